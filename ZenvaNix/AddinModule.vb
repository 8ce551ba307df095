' Declares the controls and shared state of an Add-in Express module for Excel. A ribbon tab holds
' one group of buttons, and a legacy command bar repeats most of those buttons under matching
' names. A context menu adds a popup with further commands. Excel application events come through
' adxExcelEvents. Undo bookkeeping, Excel constant values and the last request object are held
' here as fields of the module instance.
Imports System.Reflection
Imports System.ComponentModel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports AddinExpress.MSO
Imports JALRAREN.Data.Entities.ZipData
Imports System.Drawing.Text


<System.Runtime.InteropServices.Guid("2394D1B8-8A5B-43EB-A858-D71AAD6F2EDC"), System.Runtime.InteropServices.ProgId("ZenvaNix.AddinModule")> _
Partial Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

    Friend WithEvents rbtZenvaNix As AddinExpress.MSO.ADXRibbonTab
    Friend WithEvents rbgZenvaNix As AddinExpress.MSO.ADXRibbonGroup
    ''' <summary>
    ''' Ribbon buttons; each of these except rbbZenvaNix has a cmbtn counterpart with the same
    ''' suffix, so changing one command usually means changing both.
    ''' </summary>
    Friend WithEvents rbbZenvaNix As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents rbbUndo As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents rbbRedo As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents rbbWebsite As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents rbbHelp As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents rbbLicense As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents rbbSettings As AddinExpress.MSO.ADXRibbonButton
    ''' <summary>
    ''' Image lists for the button icons, one for small sizes and one for large.
    ''' </summary>
    Friend WithEvents SmallIcons As System.Windows.Forms.ImageList
    Friend WithEvents cmbZenvaNix As AddinExpress.MSO.ADXCommandBar
    Friend WithEvents cmbtnZenvaNix As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents cmbtnUndo As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents cmbtnRedo As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents cmbtnWebsite As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents cmbtnHelp As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents cmbtnLicense As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents cmbtnSettings As AddinExpress.MSO.ADXCommandBarButton
    ''' <summary>
    ''' Context menu whose popup holds the insert-data command.
    ''' </summary>
    Friend WithEvents ctmZenvaNix As AddinExpress.MSO.ADXContextMenu
    Friend WithEvents cmbPopup1 As AddinExpress.MSO.ADXCommandBarPopup
    Friend WithEvents cmbtnInsertZenvaNixData As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents LargeIcons As System.Windows.Forms.ImageList
    Friend WithEvents adxExcelEvents As AddinExpress.MSO.ADXExcelAppEvents
    Friend WithEvents cmbtnAddressVerification As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents AdxRibbonSeparator1 As AddinExpress.MSO.ADXRibbonSeparator
    Friend WithEvents AdxRibbonSeparator2 As AddinExpress.MSO.ADXRibbonSeparator
    Friend WithEvents rbtDataUsage As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmbtnDataUsage As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents rbbVerifyAddress As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents cmbtnVerifyAddress As AddinExpress.MSO.ADXCommandBarButton

    'Required by the Add-in Express Add-in Module Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Undo state has no initialisers, so the table starts as Nothing, the counter at 0 and the
    ''' flag at False until code assigns them.
    ''' </summary>
    Dim _UndoActions As Hashtable
    Dim _CurrentActionNumber As Integer
    Dim _SavingUndo As Boolean

    ''' <summary>
    ''' Excel values kept as plain Integers, so calls through the interop objects can pass them
    ''' without the Excel enum types.
    ''' </summary>
    Const xlPasteValues As Integer = -4163
    Const xlUnderlineStyleNone As Integer = -4142
    Const xlAutomatic As Integer = -4105, xlCenter As Integer = -4108, xlRight As Integer = -4152
    Const xlEdgeLeft As Integer = 7, xlEdgeRight As Integer = 10, _
        xlEdgeTop As Integer = 8, xlEdgeBottom As Integer = 9, _
        xlInsideVertical As Integer = 11, xlInsideHorizontal As Integer = 12
    ''' <summary>
    ''' xlNone holds the same value, -4142, as xlUnderlineStyleNone.
    ''' </summary>
    Const xlNone As Integer = -4142, xlMedium As Integer = -4138, xlErrorHandler As Integer = 2

    Const xlDisabled As Integer = 0
    ''' <summary>
    ''' Starts as Nothing until it is assigned.
    ''' </summary>
    Private _LastRequest As LastRequest

End Class
