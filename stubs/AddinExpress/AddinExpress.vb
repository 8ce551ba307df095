' Stand-in for Add-in Express (AddinExpress.MSO), which can't be had here: the modules and
' controls the add-in declares, with only the members it uses. Nothing is drawn in an Office
' ribbon; the host starts a module with Connect and raises its events with PerformClick,
' RaiseNewWorkbook and ShowClickOnceCustomUI. An XLL module registers the public shared functions
' of its XLLContainer class with the host as worksheet functions.
Imports System.ComponentModel
Imports System.Reflection

Namespace AddinExpress.MSO

    Public Enum ADXRibbons
        msrExcelWorkbook = 1
    End Enum

    Public Enum ADXRibbonXControlSize
        ADXRibbonXControlSizeRegular = 0
        ADXRibbonXControlSizeLarge = 1
    End Enum

    Public Enum ADXOfficeHostApp
        ohaExcel = 1
    End Enum

    Public Enum ADXMsoButtonStyle
        adxMsoButtonIconAndCaption = 3
        adxMsoButtonIconAndWrapCaption = 7
    End Enum

    Public Interface IRibbonControl
        ReadOnly Property Id As String
    End Interface

    Public Class ADXAddinModule
        Inherits Component

        Private Shared _currentInstance As ADXAddinModule
        Private _hostApplication As Object
        Private _updateChecks As Integer

        Public Event AddinInitialize As EventHandler

        Public Property AddinName As String
        Public Property SupportedApps As ADXOfficeHostApp

        Public ReadOnly Property HostApplication As Object
            Get
                Return _hostApplication
            End Get
        End Property

        Public Shared ReadOnly Property CurrentInstance As ADXAddinModule
            Get
                Return _currentInstance
            End Get
        End Property

        ''' <summary>
        ''' How often the add-in asked for an update check; there is no deployment to check here.
        ''' </summary>
        Public ReadOnly Property UpdateChecks As Integer
            Get
                Return _updateChecks
            End Get
        End Property

        Public Overridable Function GetContainer() As IContainer
            Return Nothing
        End Function

        Public Overridable Sub UninstallControls()
        End Sub

        Public Sub CheckForUpdates()
            _updateChecks += 1
        End Sub

        ''' <summary>
        ''' COM registration, which has no place here.
        ''' </summary>
        Public Shared Sub ADXRegister(t As Type)
        End Sub

        Public Shared Sub ADXUnregister(t As Type)
        End Sub

        ''' <summary>
        ''' The host loads the add-in: it becomes the current instance and AddinInitialize is raised.
        ''' </summary>
        Public Sub Connect(application As Object)
            _hostApplication = application
            _currentInstance = Me
            RaiseEvent AddinInitialize(Me, EventArgs.Empty)
        End Sub

    End Class

    ''' <summary>
    ''' The properties of the ribbon and command bar items, kept as set.
    ''' </summary>
    Public Class ADXControl
        Inherits Component

        Private ReadOnly _controls As New List(Of Object)

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property Controls As List(Of Object)
            Get
                Return _controls
            End Get
        End Property

        Public Property Id As String
        Public Property Caption As String
        Public Property Ribbons As ADXRibbons
        Public Property AutoScale As Boolean
        Public Property CenterVertically As Boolean
        Public Property Image As Integer
        Public Property ImageList As System.Windows.Forms.ImageList
        Public Property ImageTransparentColor As System.Drawing.Color
        Public Property Size As ADXRibbonXControlSize
        Public Property Visible As Boolean = True
        Public Property CommandBarName As String
        Public Property CommandBarTag As String
        Public Property ControlTag As String
        Public Property SupportedApp As ADXOfficeHostApp
        Public Property SupportedApps As ADXOfficeHostApp
        Public Property Style As ADXMsoButtonStyle
        Public Property UpdateCounter As Integer
        Public Property Temporary As Boolean

    End Class

    Public Class ADXRibbonTab
        Inherits ADXControl
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class ADXRibbonGroup
        Inherits ADXControl
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class ADXRibbonSeparator
        Inherits ADXControl
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class ADXRibbonButton
        Inherits ADXControl
        Implements IRibbonControl

        Public Event OnClick(sender As Object, control As IRibbonControl, pressed As Boolean)

        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub

        Private ReadOnly Property RibbonId As String Implements IRibbonControl.Id
            Get
                Return Id
            End Get
        End Property

        Public Sub PerformClick()
            RaiseEvent OnClick(Me, Me, False)
        End Sub
    End Class

    Public Class ADXCommandBar
        Inherits ADXControl
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class ADXContextMenu
        Inherits ADXControl
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class ADXCommandBarPopup
        Inherits ADXControl
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class ADXCommandBarButton
        Inherits ADXControl

        Public Event Click(sender As Object)

        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub

        Public Sub PerformClick()
            RaiseEvent Click(Me)
        End Sub
    End Class

    Public Class ADXExcelAppEvents
        Inherits Component

        Public Event NewWorkbook(sender As Object, hostObj As Object)

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub RaiseNewWorkbook(workbook As Object)
            RaiseEvent NewWorkbook(Me, workbook)
        End Sub
    End Class

    Public Class ADXXLLModule
        Inherits Component

        Private Shared _currentInstance As ADXXLLModule

        Public Property AddinName As String

        Public Shared ReadOnly Property CurrentInstance As ADXXLLModule
            Get
                Return _currentInstance
            End Get
        End Property

        Public Overridable Function GetContainer() As IContainer
            Return Nothing
        End Function

        Public Shared Sub RegisterXLLInternal(t As Type)
        End Sub

        Public Shared Sub UnregisterXLLInternal(t As Type)
        End Sub

        ''' <summary>
        ''' The host loads the XLL: each public shared function of the module's XLLContainer class
        ''' is registered with the host application (its RegisterFunction) under its own name.
        ''' Arguments the formula leaves out arrive as Missing.Value.
        ''' </summary>
        Public Sub Connect(application As Object)
            _currentInstance = Me
            Dim container = Me.GetType().GetNestedType("XLLContainer", BindingFlags.Public Or BindingFlags.NonPublic)
            For Each method In container.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.DeclaredOnly)
                Dim target = method
                Dim fn As Func(Of Object(), Object) =
                    Function(args)
                        Dim values(target.GetParameters().Length - 1) As Object
                        For i = 0 To values.Length - 1
                            values(i) = If(i < args.Length, args(i), Missing.Value)
                        Next
                        Try
                            Return target.Invoke(Nothing, values)
                        Catch ex As TargetInvocationException
                            Return "#VALUE!"
                        End Try
                    End Function
                CallByName(application, "RegisterFunction", CallType.Method, target.Name, fn)
            Next
        End Sub

    End Class

    Public Class ADXClickOnceUIEventArgs
        Inherits EventArgs
    End Class

    Public Class ADXClickOnceModule
        Inherits Component

        Public Property ModuleName As String

        Public Event OnShowClickOnceCustomUI(sender As Object, e As ADXClickOnceUIEventArgs)

        ''' <summary>
        ''' Raised where a ClickOnce deployment would show its custom first-run UI.
        ''' </summary>
        Public Sub ShowClickOnceCustomUI()
            RaiseEvent OnShowClickOnceCustomUI(Me, New ADXClickOnceUIEventArgs)
        End Sub
    End Class

End Namespace
