' Stand-in for VBLibrary, the VB6 migration runtime that is not to be had here, on Windows Forms:
' only the members that the migrated code calls.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms

Namespace VBLibrary
    Public Interface IVB6Component
    End Interface

    <AttributeUsage(AttributeTargets.Class Or AttributeTargets.Enum)>
    Public Class VB6ObjectAttribute
        Inherits Attribute

        Public ReadOnly ProgId As String

        Public Sub New(ByVal sProgId As String)
            ProgId = sProgId
        End Sub
    End Class

    Public Module VisualBasic6_Support
        ' Windows Forms needs nothing set up before a migrated control runs.
        Public Sub EnsureVB6LibraryInitialization()
        End Sub
    End Module

    Public Module VB6Methods
        Public Sub DoEvents6()
            Application.DoEvents()
        End Sub

        Public Function Len6(ByVal Expression As String) As Integer
            Return Len(Expression)
        End Function

        Public Function String6(ByVal Number As Integer, ByVal Character As String) As String
            Return StrDup(Number, Character)
        End Function

        Public Function IsNumeric6(ByVal Expression As Object) As Boolean
            Return IsNumeric(Expression)
        End Function
    End Module

    Public Module VB6Utils
        ' Raises the sender's event through the dispatcher given, else the sender's nested
        ' <eventName>EventDispatcher, as on a single control (index -1).
        Public Sub DispatchEvent(ByVal sender As IVB6Component, ByVal eventName As String, ByVal args() As Object, Optional ByVal dispatcher As Events.VB6EventDispatcherBase = Nothing)
            Dim oHandler As [Delegate] = CType(sender.GetType().GetField(eventName & "Event", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(sender), [Delegate])
            If oHandler Is Nothing Then Exit Sub
            If dispatcher Is Nothing Then
                dispatcher = CType(Activator.CreateInstance(sender.GetType().GetNestedType(eventName & "EventDispatcher")), Events.VB6EventDispatcherBase)
            End If
            dispatcher.Sender = sender
            dispatcher.EventName = eventName
            dispatcher.Dispatch(oHandler, -1, args)
        End Sub
    End Module

    Namespace VBRUN
        Public Enum ComboBoxConstants
            vbComboDropdownList = 2
        End Enum
    End Namespace

    Namespace Events
        Public MustInherit Class VB6EventDispatcherBase
            Public Sender As IVB6Component
            Public EventName As String

            ' The dispatcher itself stands between a control's own event and its owner's.
            Public ReadOnly Property Interceptor() As VB6EventDispatcherBase
                Get
                    Return Me
                End Get
            End Property

            Public Sub DispatchEvent(ByVal args() As Object)
                VB6Utils.DispatchEvent(Sender, EventName, args, Me)
            End Sub

            Public MustOverride Sub Dispatch(ByVal handler_ As [Delegate], ByVal index_ As Short, ByVal ParamArray args_() As Object)
        End Class

        Public Delegate Sub VB6BooleanEventHandler(ByVal Value As Boolean)

        Public Class VB6BooleanEventDispatcher
            Inherits VB6EventDispatcherBase

            Public Shared Sub Raise(ByVal sender As IVB6Component, ByVal eventName As String, ByVal Value As Boolean)
                VB6Utils.DispatchEvent(sender, eventName, New Object() {Value}, New VB6BooleanEventDispatcher)
            End Sub

            Public Overrides Sub Dispatch(ByVal handler_ As [Delegate], ByVal index_ As Short, ByVal ParamArray args_() As Object)
                DirectCast(handler_, VB6BooleanEventHandler).Invoke(CBool(args_(0)))
            End Sub
        End Class
    End Namespace

    Public Class VB6UserControl
        Inherits UserControl
        Implements IVB6Component, ISupportInitialize

        Private mInicializado As Boolean
        Private mObjectIsInitializing As Boolean

        ' Set around InitializeComponent; when it is cleared the first time, construction is over
        ' and UserControl_Initialize_VB6 runs, as VB6's Initialize did.
        Protected Property ObjectIsInitializing() As Boolean
            Get
                Return mObjectIsInitializing
            End Get
            Set(ByVal Value As Boolean)
                mObjectIsInitializing = Value
                If Not Value AndAlso Not mInicializado Then
                    mInicializado = True
                    UserControl_Initialize_VB6()
                End If
            End Set
        End Property

        ' The width in twips, 15 to a pixel.
        Public Property WidthTwips() As Single
            Get
                Return Width * 15
            End Get
            Set(ByVal Value As Single)
                ' Twips are fixed here at 15 to a pixel, the 96 DPI figure, whereas VB6 takes
                ' twips per pixel from the screen's DPI.
                Width = CInt(Value / 15)
            End Set
        End Property

        Protected Overridable Sub InitializeComponents()
        End Sub

        Protected Overridable Sub UserControl_Initialize_VB6()
        End Sub

        Protected Overridable Sub UserControl_Terminate_VB6()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then UserControl_Terminate_VB6()
            MyBase.Dispose(disposing)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class VB6ComboBox
        Inherits ComboBox

        ' VB6's Click: raised when the selection changes, by a user's pick or a ListIndex set.
        Public Shadows Event Click As EventHandler

        Public WriteOnly Property Style() As VBRUN.ComboBoxConstants
            Set(ByVal Value As VBRUN.ComboBoxConstants)
                ' Any style but 2 gives a drop-down here, so VB6's simple combo, style 1, has no
                ' match in this stub.
                DropDownStyle = If(Value = VBRUN.ComboBoxConstants.vbComboDropdownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        Public ReadOnly Property ListCount() As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>
        ''' Write-only in this stub, whereas VB6's ListIndex can also be read, giving -1 when
        ''' nothing is selected.
        ''' </summary>
        Public WriteOnly Property ListIndex() As Integer
            Set(ByVal Value As Integer)
                SelectedIndex = Value
            End Set
        End Property

        ' The width in twips, 15 to a pixel, as VB6 code sets it at run time.
        Public Shadows WriteOnly Property Width() As Single
            Set(ByVal Value As Single)
                MyBase.Width = CInt(Value / 15)
            End Set
        End Property

        Public Sub Clear()
            Items.Clear()
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent Click(Me, e)
        End Sub
    End Class
End Namespace
