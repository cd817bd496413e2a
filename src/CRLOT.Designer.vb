<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CRLOT

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cbLotacao = New VBLibrary.VB6ComboBox
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbLotacao
        '
        Me.cbLotacao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLotacao.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbLotacao.Location = New System.Drawing.Point(0, 0)
        Me.cbLotacao.Name = "cbLotacao"
        Me.cbLotacao.Size = New System.Drawing.Size(389, 21)
        Me.cbLotacao.Style = VBLibrary.VBRUN.ComboBoxConstants.vbComboDropdownList
        Me.cbLotacao.TabIndex = 0
        '
        'CRLOT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.cbLotacao)
        Me.MinimumSize = New System.Drawing.Size(150, 23)
        Me.Name = "CRLOT"
        Me.Size = New System.Drawing.Size(396, 23)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents cbLotacao As VBLibrary.VB6ComboBox

End Class
