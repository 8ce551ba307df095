Imports System.ComponentModel
Imports System.Resources
Imports System.IO.Path
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Partial Public Class AddinModule

    Inherits AddinExpress.MSO.ADXAddinModule

#Region "Declarations"

    ''' <summary>
    ''' Both flags start False, and the shown code reads and writes them only through the private
    ''' properties of the same names.
    ''' </summary>
    Private _CheckVersionAtStartup As Boolean = False
    Private _ShowInstructionsAtStartup As Boolean = False
    ''' <summary>
    ''' Starts False, so a fill saves no undo copy and leaves the Undo and Redo buttons alone until
    ''' something sets the property. ShowSettings sets it from the registry after the settings
    ''' dialog closes with OK.
    ''' </summary>
    Private _UseUndoAndRedoFeature As Boolean = False
    ''' <summary>
    ''' Holds the active cell's address from the latest undo action, as set by ShowStreamerDialog
    ''' and PerformVerifyAddress. It stays empty until the first action is recorded.
    ''' </summary>
    Private _LastIdentifierLoc As String = String.Empty
    Private Row_sel As Integer = 0
    Private Col_sel As Integer = 0

#End Region

#Region "Constructor"

    ''' <summary>
    ''' EnableVisualStyles must run before any window is created, so it precedes
    ''' InitializeComponent.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the Component Designer.
        System.Windows.Forms.Application.EnableVisualStyles()
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Component Designer"

    ' NOTE: The following procedure is required by the Add-in Express designer.
    ' It can be modified using the Add-in Express form editor. 
    '  Do not modify it in the code editor. 
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddinModule))
        Me.rbtZenvaNix = New AddinExpress.MSO.ADXRibbonTab(Me.components)
        Me.rbgZenvaNix = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.rbbZenvaNix = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.LargeIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.rbbVerifyAddress = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.rbbUndo = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.rbbRedo = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonSeparator1 = New AddinExpress.MSO.ADXRibbonSeparator(Me.components)
        Me.rbbWebsite = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.rbbHelp = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonSeparator2 = New AddinExpress.MSO.ADXRibbonSeparator(Me.components)
        Me.rbbLicense = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.rbtDataUsage = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.rbbSettings = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.SmallIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.cmbZenvaNix = New AddinExpress.MSO.ADXCommandBar(Me.components)
        Me.cmbtnZenvaNix = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.cmbtnVerifyAddress = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.cmbtnUndo = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.cmbtnRedo = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.cmbtnWebsite = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.cmbtnHelp = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.cmbtnLicense = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.cmbtnDataUsage = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.cmbtnSettings = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.ctmZenvaNix = New AddinExpress.MSO.ADXContextMenu(Me.components)
        Me.cmbPopup1 = New AddinExpress.MSO.ADXCommandBarPopup(Me.components)
        Me.cmbtnInsertZenvaNixData = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.cmbtnAddressVerification = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
        Me.adxExcelEvents = New AddinExpress.MSO.ADXExcelAppEvents(Me.components)
        '
        'rbtZenvaNix
        '
        Me.rbtZenvaNix.Caption = "ZenvaNix"
        Me.rbtZenvaNix.Controls.Add(Me.rbgZenvaNix)
        Me.rbtZenvaNix.Id = "adxRibbonTab_20cfcdd5eb0c4c55b28094d085bbeef1"
        Me.rbtZenvaNix.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        '
        'rbgZenvaNix
        '
        Me.rbgZenvaNix.AutoScale = True
        Me.rbgZenvaNix.CenterVertically = True
        Me.rbgZenvaNix.Controls.Add(Me.rbbZenvaNix)
        Me.rbgZenvaNix.Controls.Add(Me.rbbVerifyAddress)
        Me.rbgZenvaNix.Controls.Add(Me.rbbUndo)
        Me.rbgZenvaNix.Controls.Add(Me.rbbRedo)
        Me.rbgZenvaNix.Controls.Add(Me.AdxRibbonSeparator1)
        Me.rbgZenvaNix.Controls.Add(Me.rbbWebsite)
        Me.rbgZenvaNix.Controls.Add(Me.rbbHelp)
        Me.rbgZenvaNix.Controls.Add(Me.AdxRibbonSeparator2)
        Me.rbgZenvaNix.Controls.Add(Me.rbbLicense)
        Me.rbgZenvaNix.Controls.Add(Me.rbtDataUsage)
        Me.rbgZenvaNix.Controls.Add(Me.rbbSettings)
        Me.rbgZenvaNix.Id = "adxRibbonGroup_b55584f1e29a4705ba8910fcdba0511a"
        Me.rbgZenvaNix.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbgZenvaNix.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        '
        'rbbZenvaNix
        '
        Me.rbbZenvaNix.Caption = "ZenvaNix"
        Me.rbbZenvaNix.Id = "adxRibbonButton_a9bb12222c0c47f397e1348eaa2d9359"
        Me.rbbZenvaNix.Image = 0
        Me.rbbZenvaNix.ImageList = Me.LargeIcons
        Me.rbbZenvaNix.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbbZenvaNix.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.rbbZenvaNix.Size = AddinExpress.MSO.ADXRibbonXControlSize.ADXRibbonXControlSizeLarge
        '
        'LargeIcons
        '
        Me.LargeIcons.ImageStream = CType(resources.GetObject("LargeIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.LargeIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.LargeIcons.Images.SetKeyName(0, "ZenvaNix.png")
        Me.LargeIcons.Images.SetKeyName(1, "VerifyAddress.png")
        Me.LargeIcons.Images.SetKeyName(2, "Undo.png")
        Me.LargeIcons.Images.SetKeyName(3, "Redo.png")
        Me.LargeIcons.Images.SetKeyName(4, "Website.png")
        Me.LargeIcons.Images.SetKeyName(5, "Help.png")
        Me.LargeIcons.Images.SetKeyName(6, "License.png")
        Me.LargeIcons.Images.SetKeyName(7, "DataUsage.png")
        Me.LargeIcons.Images.SetKeyName(8, "Settings.png")
        '
        'rbbVerifyAddress
        '
        Me.rbbVerifyAddress.Caption = "Verify Address"
        Me.rbbVerifyAddress.Id = "adxRibbonButton_23073ef248a746ff998699dc1efefcd6"
        Me.rbbVerifyAddress.Image = 1
        Me.rbbVerifyAddress.ImageList = Me.LargeIcons
        Me.rbbVerifyAddress.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbbVerifyAddress.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.rbbVerifyAddress.Size = AddinExpress.MSO.ADXRibbonXControlSize.ADXRibbonXControlSizeLarge
        '
        'rbbUndo
        '
        Me.rbbUndo.Caption = "Undo"
        Me.rbbUndo.Id = "adxRibbonButton_909829ac4815437688acb8d669b75e03"
        Me.rbbUndo.Image = 2
        Me.rbbUndo.ImageList = Me.LargeIcons
        Me.rbbUndo.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbbUndo.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.rbbUndo.Size = AddinExpress.MSO.ADXRibbonXControlSize.ADXRibbonXControlSizeLarge
        '
        'rbbRedo
        '
        Me.rbbRedo.Caption = "Redo"
        Me.rbbRedo.Id = "adxRibbonButton_954327eb8c804549896b1131c2fdbbd5"
        Me.rbbRedo.Image = 3
        Me.rbbRedo.ImageList = Me.LargeIcons
        Me.rbbRedo.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbbRedo.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.rbbRedo.Size = AddinExpress.MSO.ADXRibbonXControlSize.ADXRibbonXControlSizeLarge
        '
        'AdxRibbonSeparator1
        '
        Me.AdxRibbonSeparator1.Id = "adxRibbonSeparator_b3ad3dc573da4af3897d02ec4bc3408b"
        Me.AdxRibbonSeparator1.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        '
        'rbbWebsite
        '
        Me.rbbWebsite.Caption = "Website"
        Me.rbbWebsite.Id = "adxRibbonButton_e474153601e34b1d95a40258e944a7ff"
        Me.rbbWebsite.Image = 4
        Me.rbbWebsite.ImageList = Me.LargeIcons
        Me.rbbWebsite.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbbWebsite.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.rbbWebsite.Size = AddinExpress.MSO.ADXRibbonXControlSize.ADXRibbonXControlSizeLarge
        '
        'rbbHelp
        '
        Me.rbbHelp.Caption = "Help"
        Me.rbbHelp.Id = "adxRibbonButton_6232344d6c734b39aba66792aa29e2c7"
        Me.rbbHelp.Image = 5
        Me.rbbHelp.ImageList = Me.LargeIcons
        Me.rbbHelp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbbHelp.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.rbbHelp.Size = AddinExpress.MSO.ADXRibbonXControlSize.ADXRibbonXControlSizeLarge
        '
        'AdxRibbonSeparator2
        '
        Me.AdxRibbonSeparator2.Id = "adxRibbonSeparator_7fd6a534dace4431bbf2fde84d5922d6"
        Me.AdxRibbonSeparator2.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        '
        'rbbLicense
        '
        Me.rbbLicense.Caption = "License"
        Me.rbbLicense.Id = "adxRibbonButton_3e61bd69ad2240908862fb07ad847b81"
        Me.rbbLicense.Image = 6
        Me.rbbLicense.ImageList = Me.LargeIcons
        Me.rbbLicense.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbbLicense.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.rbbLicense.Size = AddinExpress.MSO.ADXRibbonXControlSize.ADXRibbonXControlSizeLarge
        '
        'rbtDataUsage
        '
        Me.rbtDataUsage.Caption = "Data Usage"
        Me.rbtDataUsage.Id = "adxRibbonButton_b0acf9a63d2c43ac80886e5568aebcaa"
        Me.rbtDataUsage.Image = 7
        Me.rbtDataUsage.ImageList = Me.LargeIcons
        Me.rbtDataUsage.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtDataUsage.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.rbtDataUsage.Size = AddinExpress.MSO.ADXRibbonXControlSize.ADXRibbonXControlSizeLarge
        '
        'rbbSettings
        '
        Me.rbbSettings.Caption = "Settings"
        Me.rbbSettings.Id = "adxRibbonButton_d0321676096245f6a14dc54160e53374"
        Me.rbbSettings.Image = 8
        Me.rbbSettings.ImageList = Me.LargeIcons
        Me.rbbSettings.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbbSettings.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.rbbSettings.Size = AddinExpress.MSO.ADXRibbonXControlSize.ADXRibbonXControlSizeLarge
        '
        'SmallIcons
        '
        Me.SmallIcons.ImageStream = CType(resources.GetObject("SmallIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.SmallIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.SmallIcons.Images.SetKeyName(0, "ZenvaNix.png")
        Me.SmallIcons.Images.SetKeyName(1, "VerifyAddress.png")
        Me.SmallIcons.Images.SetKeyName(2, "Undo.png")
        Me.SmallIcons.Images.SetKeyName(3, "Redo.png")
        Me.SmallIcons.Images.SetKeyName(4, "Website.png")
        Me.SmallIcons.Images.SetKeyName(5, "Help.png")
        Me.SmallIcons.Images.SetKeyName(6, "License.png")
        Me.SmallIcons.Images.SetKeyName(7, "DataUsage.png")
        Me.SmallIcons.Images.SetKeyName(8, "Settings.png")
        '
        'cmbZenvaNix
        '
        Me.cmbZenvaNix.CommandBarName = "cmbZenvaNix"
        Me.cmbZenvaNix.CommandBarTag = "a4084f97-c5cf-4b37-98f6-97d74bc9c106"
        Me.cmbZenvaNix.Controls.Add(Me.cmbtnZenvaNix)
        Me.cmbZenvaNix.Controls.Add(Me.cmbtnVerifyAddress)
        Me.cmbZenvaNix.Controls.Add(Me.cmbtnUndo)
        Me.cmbZenvaNix.Controls.Add(Me.cmbtnRedo)
        Me.cmbZenvaNix.Controls.Add(Me.cmbtnWebsite)
        Me.cmbZenvaNix.Controls.Add(Me.cmbtnHelp)
        Me.cmbZenvaNix.Controls.Add(Me.cmbtnLicense)
        Me.cmbZenvaNix.Controls.Add(Me.cmbtnDataUsage)
        Me.cmbZenvaNix.Controls.Add(Me.cmbtnSettings)
        Me.cmbZenvaNix.SupportedApps = AddinExpress.MSO.ADXOfficeHostApp.ohaExcel
        Me.cmbZenvaNix.UpdateCounter = 4
        '
        'cmbtnZenvaNix
        '
        Me.cmbtnZenvaNix.Caption = "ZenvaNix"
        Me.cmbtnZenvaNix.ControlTag = "46cce170-e024-4794-8e47-841dac0ec7ee"
        Me.cmbtnZenvaNix.Image = 0
        Me.cmbtnZenvaNix.ImageList = Me.SmallIcons
        Me.cmbtnZenvaNix.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmbtnZenvaNix.Style = AddinExpress.MSO.ADXMsoButtonStyle.adxMsoButtonIconAndCaption
        Me.cmbtnZenvaNix.UpdateCounter = 6
        '
        'cmbtnVerifyAddress
        '
        Me.cmbtnVerifyAddress.Caption = "Verify Address"
        Me.cmbtnVerifyAddress.ControlTag = "f1daae37-1a32-412c-9996-ab867e08b053"
        Me.cmbtnVerifyAddress.Image = 1
        Me.cmbtnVerifyAddress.ImageList = Me.SmallIcons
        Me.cmbtnVerifyAddress.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmbtnVerifyAddress.Style = AddinExpress.MSO.ADXMsoButtonStyle.adxMsoButtonIconAndCaption
        Me.cmbtnVerifyAddress.UpdateCounter = 5
        '
        'cmbtnUndo
        '
        Me.cmbtnUndo.Caption = "Undo"
        Me.cmbtnUndo.ControlTag = "6fa958e0-fdc9-4a01-afb1-e03406171730"
        Me.cmbtnUndo.Image = 2
        Me.cmbtnUndo.ImageList = Me.SmallIcons
        Me.cmbtnUndo.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmbtnUndo.Style = AddinExpress.MSO.ADXMsoButtonStyle.adxMsoButtonIconAndCaption
        Me.cmbtnUndo.UpdateCounter = 11
        '
        'cmbtnRedo
        '
        Me.cmbtnRedo.Caption = "Redo"
        Me.cmbtnRedo.ControlTag = "03d8aa5f-b106-45f8-a864-983dad079092"
        Me.cmbtnRedo.Image = 3
        Me.cmbtnRedo.ImageList = Me.SmallIcons
        Me.cmbtnRedo.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmbtnRedo.Style = AddinExpress.MSO.ADXMsoButtonStyle.adxMsoButtonIconAndCaption
        Me.cmbtnRedo.UpdateCounter = 11
        '
        'cmbtnWebsite
        '
        Me.cmbtnWebsite.Caption = "Website"
        Me.cmbtnWebsite.ControlTag = "8880a9ef-95d3-4bbb-9a6f-26f603a6521f"
        Me.cmbtnWebsite.Image = 4
        Me.cmbtnWebsite.ImageList = Me.SmallIcons
        Me.cmbtnWebsite.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmbtnWebsite.Style = AddinExpress.MSO.ADXMsoButtonStyle.adxMsoButtonIconAndCaption
        Me.cmbtnWebsite.UpdateCounter = 12
        '
        'cmbtnHelp
        '
        Me.cmbtnHelp.Caption = "Help"
        Me.cmbtnHelp.ControlTag = "8bed2c10-9bd6-41da-91bf-50bd90230066"
        Me.cmbtnHelp.Image = 5
        Me.cmbtnHelp.ImageList = Me.SmallIcons
        Me.cmbtnHelp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmbtnHelp.Style = AddinExpress.MSO.ADXMsoButtonStyle.adxMsoButtonIconAndCaption
        Me.cmbtnHelp.UpdateCounter = 12
        '
        'cmbtnLicense
        '
        Me.cmbtnLicense.Caption = "License"
        Me.cmbtnLicense.ControlTag = "6dd9fcc0-fbbe-48aa-861f-ff3a97ade335"
        Me.cmbtnLicense.Image = 6
        Me.cmbtnLicense.ImageList = Me.SmallIcons
        Me.cmbtnLicense.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmbtnLicense.Style = AddinExpress.MSO.ADXMsoButtonStyle.adxMsoButtonIconAndWrapCaption
        Me.cmbtnLicense.UpdateCounter = 11
        '
        'cmbtnDataUsage
        '
        Me.cmbtnDataUsage.Caption = "Data Usage"
        Me.cmbtnDataUsage.ControlTag = "7f045e89-620a-414c-8b50-f9009ebf48e4"
        Me.cmbtnDataUsage.Image = 7
        Me.cmbtnDataUsage.ImageList = Me.SmallIcons
        Me.cmbtnDataUsage.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmbtnDataUsage.Style = AddinExpress.MSO.ADXMsoButtonStyle.adxMsoButtonIconAndCaption
        Me.cmbtnDataUsage.UpdateCounter = 9
        '
        'cmbtnSettings
        '
        Me.cmbtnSettings.Caption = "Settings"
        Me.cmbtnSettings.ControlTag = "fc5ff7cb-7c7e-46c5-a403-a16924d00292"
        Me.cmbtnSettings.Image = 8
        Me.cmbtnSettings.ImageList = Me.SmallIcons
        Me.cmbtnSettings.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmbtnSettings.Style = AddinExpress.MSO.ADXMsoButtonStyle.adxMsoButtonIconAndCaption
        Me.cmbtnSettings.UpdateCounter = 14
        '
        'ctmZenvaNix
        '
        Me.ctmZenvaNix.CommandBarName = "Cell"
        Me.ctmZenvaNix.CommandBarTag = "d0ebedf6-a125-41fc-b006-d5d9df0db9cf"
        Me.ctmZenvaNix.Controls.Add(Me.cmbPopup1)
        Me.ctmZenvaNix.SupportedApp = AddinExpress.MSO.ADXOfficeHostApp.ohaExcel
        Me.ctmZenvaNix.SupportedApps = AddinExpress.MSO.ADXOfficeHostApp.ohaExcel
        Me.ctmZenvaNix.Temporary = True
        Me.ctmZenvaNix.UpdateCounter = 12
        '
        'cmbPopup1
        '
        Me.cmbPopup1.Caption = "ZenvaNix"
        Me.cmbPopup1.Controls.Add(Me.cmbtnInsertZenvaNixData)
        Me.cmbPopup1.Controls.Add(Me.cmbtnAddressVerification)
        Me.cmbPopup1.ControlTag = "7cf01ae9-d459-4380-bb29-830d4eef60c9"
        Me.cmbPopup1.Temporary = True
        Me.cmbPopup1.UpdateCounter = 2
        '
        'cmbtnInsertZenvaNixData
        '
        Me.cmbtnInsertZenvaNixData.Caption = "Insert ZenvaNix Data"
        Me.cmbtnInsertZenvaNixData.ControlTag = "de756e3a-771e-47ea-a705-c4b3df578405"
        Me.cmbtnInsertZenvaNixData.Image = 0
        Me.cmbtnInsertZenvaNixData.ImageList = Me.SmallIcons
        Me.cmbtnInsertZenvaNixData.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmbtnInsertZenvaNixData.Style = AddinExpress.MSO.ADXMsoButtonStyle.adxMsoButtonIconAndCaption
        Me.cmbtnInsertZenvaNixData.Temporary = True
        Me.cmbtnInsertZenvaNixData.UpdateCounter = 5
        '
        'cmbtnAddressVerification
        '
        Me.cmbtnAddressVerification.Caption = "Address Verification"
        Me.cmbtnAddressVerification.ControlTag = "11ae1ea6-34be-4510-a66c-e61639f98533"
        Me.cmbtnAddressVerification.Image = 1
        Me.cmbtnAddressVerification.ImageList = Me.SmallIcons
        Me.cmbtnAddressVerification.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.cmbtnAddressVerification.Style = AddinExpress.MSO.ADXMsoButtonStyle.adxMsoButtonIconAndCaption
        Me.cmbtnAddressVerification.Temporary = True
        Me.cmbtnAddressVerification.UpdateCounter = 5
        '
        'AddinName
        '
        Me.AddinName = "ZenvaNix"
        Me.SupportedApps = AddinExpress.MSO.ADXOfficeHostApp.ohaExcel

    End Sub

    ''' <summary>
    ''' Creates the container on demand so callers never receive Nothing.
    ''' </summary>
    Public Overrides Function GetContainer() As System.ComponentModel.IContainer
        ' This branch is taken only when the container is asked for before InitializeComponent has
        ' run. InitializeComponent then assigns a new Container of its own.
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If
        Return components
    End Function

    ''' <summary>
    ''' Called when the assembly is registered for COM; registration is handed to Add-in Express.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub AddinRegister(ByVal t As Type)
        Call AddinExpress.MSO.ADXAddinModule.ADXRegister(t)
    End Sub

    ''' <summary>
    ''' Called when the assembly is unregistered for COM; it mirrors AddinRegister.
    ''' </summary>
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub AddinUnregister(ByVal t As Type)
        Call AddinExpress.MSO.ADXAddinModule.ADXUnregister(t)
    End Sub

    ''' <summary>
    ''' This override only calls the base method, so controls are removed exactly as Add-in Express
    ''' does it by default.
    ''' </summary>
    Public Overrides Sub UninstallControls()
        MyBase.UninstallControls()
    End Sub

#End Region

#Region "Initialisation / AddinExpress"

    ''' <summary>
    ''' All start-up work runs from here, once Add-in Express raises AddinInitialize.
    ''' </summary>
    Private Sub AddinModule_AddinInitialize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.AddinInitialize

        Call Me.Startup()

    End Sub

    ''' <summary>
    ''' Shadows the base property to return the typed module. The CType throws if the current
    ''' instance is not an AddinModule.
    ''' </summary>
    Public Shared Shadows ReadOnly Property CurrentInstance() As AddinModule
        Get
            CurrentInstance = CType(AddinExpress.MSO.ADXAddinModule.CurrentInstance, AddinModule)
        End Get
    End Property

    ''' <summary>
    ''' This cast holds only while the host is Excel, the only application listed in SupportedApps.
    ''' </summary>
    Public ReadOnly Property ExcelApp() As Excel._Application
        Get
            ' The commands read this property at each step instead of holding the application
            ' object, so every use repeats the cast of HostApplication.
            Return CType(HostApplication, Excel._Application)
        End Get
    End Property

    Private Property CheckVersionAtStartup() As Boolean
        Get
            Return _CheckVersionAtStartup
        End Get
        Set(ByVal value As Boolean)
            _CheckVersionAtStartup = value
        End Set
    End Property

    Private Property ShowInstructionsAtStartup() As Boolean
        Get
            Return _ShowInstructionsAtStartup
        End Get
        Set(ByVal value As Boolean)
            _ShowInstructionsAtStartup = value
        End Set
    End Property

    ''' <summary>
    ''' ShowStreamerDialog and PerformVerifyAddress read this at the start of each run to decide
    ''' whether to save an undo copy. A change made in ShowSettings therefore applies from the next
    ''' run on.
    ''' </summary>
    Private Property UseUndoAndRedoFeature() As Boolean
        Get
            Return _UseUndoAndRedoFeature
        End Get
        Set(ByVal value As Boolean)
            _UseUndoAndRedoFeature = value
        End Set
    End Property

    ''' <summary>
    ''' This is the add-in's base directory, so every user of the installation shares it.
    ''' </summary>
    Private ReadOnly Property StoragePath As String
        Get
            ' Undo copies and workbooks saved for undo go here, and PerformUndo and PerformRedo
            ' delete ZenvaNixUndo_ copies from here. Callers append a file name directly, which
            ' relies on BaseDirectory ending with a path separator.
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    ''' <summary>
    ''' Maps a workbook name to its UndoActionData record. Callers read a record, change its fields
    ''' and store it back under the same key. A workbook whose name changes no longer matches its
    ''' earlier record and starts a fresh one.
    ''' </summary>
    Private Property UndoActions As Hashtable
        Get
            Return _UndoActions
        End Get
        Set(ByVal value As Hashtable)
            _UndoActions = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the per-workbook action number after a fill or a verify. PerformUndo and PerformRedo
    ''' change only the record in UndoActions, so this value can lag behind after an undo or redo.
    ''' </summary>
    Private Property CurrentActionNumber As Integer
        Get
            Return _CurrentActionNumber
        End Get
        Set(ByVal value As Integer)
            _CurrentActionNumber = value
        End Set
    End Property

    ''' <summary>
    ''' True only while ShowStreamerDialog or PerformVerifyAddress records an undo copy. The
    ''' NewWorkbook handler checks it so that a workbook created during that step does not hide the
    ''' Undo and Redo buttons.
    ''' </summary>
    Private Property SavingUndo As Boolean
        Get
            Return _SavingUndo
        End Get
        Set(ByVal value As Boolean)
            _SavingUndo = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the Range.Address text of the active cell at the latest fill or verify, such as $B$3
    ''' for column B, row 3. The per-workbook record in UndoActions keeps its own copy.
    ''' </summary>
    Private Property LastIdentifierLoc As String
        Get
            Return _LastIdentifierLoc
        End Get
        Set(ByVal value As String)
            _LastIdentifierLoc = value
        End Set
    End Property


    ''' <summary>
    ''' Add-in Express raises this when Excel creates a new workbook. hostObj is not used here.
    ''' </summary>
    Private Sub adxExcelEvents_NewWorkbook(ByVal sender As Object, ByVal hostObj As Object) Handles adxExcelEvents.NewWorkbook

        ' The wait cursor is set outside the Try. The Finally block resets it on every path,
        ' including the early exit and any exception the Catch swallows.
        ExcelApp.Cursor = Excel.XlMousePointer.xlWait

        Try

            ' When SavingUndo is set, the new workbook leaves the undo and redo buttons as they
            ' are. Exit Sub inside the Try still runs the Finally block, so the cursor is
            ' restored.
            If SavingUndo Then Exit Sub

            ' A new workbook starts with both undo and redo hidden, whatever state the previous
            ' workbook left them in.
            ShowHideUndoButtons(False)
            ShowHideRedoButtons(False)

        Catch ex As Exception

        Finally

            ExcelApp.Cursor = Excel.XlMousePointer.xlDefault

        End Try

    End Sub

#End Region

#Region "ZenvaNix.dll"

    ''' <summary>
    ''' Each ribbon button and its command bar twin call the same routine, so both surfaces behave
    ''' alike. A change belongs in the shared routine, not in the handlers.
    ''' </summary>
    Private Sub rbbZenvaNix_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbbZenvaNix.OnClick

        ShowStreamerDialog()

    End Sub

    Private Sub cmbtnZenvaNix_Click(ByVal sender As Object) Handles cmbtnZenvaNix.Click

        ShowStreamerDialog()

    End Sub

    Private Sub rbbVerifyAddress_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbbVerifyAddress.OnClick

        PerformVerifyAddress()

    End Sub

    Private Sub cmbtnVerifyAddress_Click(ByVal sender As Object) Handles cmbtnVerifyAddress.Click

        PerformVerifyAddress()

    End Sub

    Private Sub rbbUndo_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbbUndo.OnClick

        ' Neither undo handler checks the action count. The lower bound rests on
        ' ShowHideUndoButtons hiding the ribbon and command bar buttons together.
        PerformUndo()

    End Sub

    Private Sub cmbtnUndo_Click(ByVal sender As Object) Handles cmbtnUndo.Click

        PerformUndo()

    End Sub

    Private Sub rbbRedo_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbbRedo.OnClick

        PerformRedo()

    End Sub

    Private Sub cmbtnRedo_Click(ByVal sender As Object) Handles cmbtnRedo.Click

        PerformRedo()

    End Sub

    Private Sub rbbWebsite_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbbWebsite.OnClick

        OpenWebsite()

    End Sub

    Private Sub cmbtnWebsite_Click(ByVal sender As Object) Handles cmbtnWebsite.Click

        OpenWebsite()

    End Sub

    Private Sub rbbHelp_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbbHelp.OnClick

        OpenHelp()

    End Sub

    Private Sub cmbtnHelp_Click(ByVal sender As Object) Handles cmbtnHelp.Click

        OpenHelp()

    End Sub

    Private Sub rbbLicense_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbbLicense.OnClick

        ShowLicense()

    End Sub

    Private Sub cmbtnLicense_Click(ByVal sender As Object) Handles cmbtnLicense.Click

        ShowLicense()

    End Sub

    ''' <summary>
    ''' This handles rbtDataUsage, the field InitializeComponent creates for the Data Usage ribbon
    ''' button. Renaming that field must be matched in the Handles clause.
    ''' </summary>
    Private Sub rbbDataUsage_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbtDataUsage.OnClick

        ShowDataUsage()

    End Sub

    Private Sub cmbtnDataUsage_Click(ByVal sender As Object) Handles cmbtnDataUsage.Click

        ShowDataUsage()

    End Sub

    Private Sub rbbSettings_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles rbbSettings.OnClick

        ' Closing the settings dialog with OK may switch the undo feature on or off. Buttons
        ' already shown keep their state until the next fill, verify, undo or redo.
        ShowSettings()

    End Sub

    Private Sub cmbtnSettings_Click(ByVal sender As Object) Handles cmbtnSettings.Click

        ShowSettings()

    End Sub

#End Region

End Class
