Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the ZipData service stand-in on a free port of 127.0.0.1 and points the data service
''' client and the registration service proxy at it (ZIPDATA_SERVICE_URL, ZENVANIXDATA_SERVICE_URL).
''' </summary>
Public NotInheritable Class ServiceFixture
    Implements IDisposable

    Private ReadOnly _service As Process

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ZipDataService.exe")
        _service = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1}", exe, port)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        _service.StandardOutput.ReadLine()
        Environment.SetEnvironmentVariable("ZIPDATA_SERVICE_URL", String.Format("http://127.0.0.1:{0}/JALRAREN.Services.ZipData", port))
        Environment.SetEnvironmentVariable("ZENVANIXDATA_SERVICE_URL", String.Format("http://127.0.0.1:{0}/ZenvaNixData/ZenvaNixFunctions.asmx", port))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _service.Kill()
        _service.Dispose()
    End Sub

End Class

''' <summary>
''' A fresh start for each test: the add-in's registry key and session cleared, a workbook file,
''' and the host example with the add-in's modules.
''' </summary>
Public MustInherit Class HostTest
    Implements IClassFixture(Of ServiceFixture), IDisposable

    Protected Const User As String = "demo@zenvanix.example"
    Protected Const Password As String = "Demo-Pass-1"
    Protected ReadOnly Host As New ExcelHost.ExcelHost
    Protected ReadOnly Book As String = Path.Combine(Path.GetTempPath(), "zenvanix-" & Guid.NewGuid().ToString("N") & ".tsv")

    Protected Sub New()
        ' The add-in keeps its workbook copies in its base directory, which Windows hands out with a
        ' closing separator; the test host's lacks it.
        If Not AppDomain.CurrentDomain.BaseDirectory.EndsWith(Path.DirectorySeparatorChar) Then
            Dim setup = CType(GetType(AppDomain).GetProperty("SetupInformationNoCopy", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(AppDomain.CurrentDomain), AppDomainSetup)
            setup.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory & Path.DirectorySeparatorChar
        End If
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\JALRARENTechnologies\ZenvaNix", False)
        Common.SessionUsername = Nothing
        Common.SessionPassword = Nothing
        Common.DataFeeds = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(Book)
    End Sub

    ''' <summary>
    ''' Loads the add-in as Excel does, then opens a book of the given rows (cells split by tabs).
    ''' </summary>
    Protected Sub Start(ParamArray rows() As String)
        File.WriteAllLines(Book, rows)
        Host.Start()
        Host.Open(Book)
    End Sub

    Protected Shared Sub StoreCredentials(user As String, password As String)
        RegistryHelper.SetValue("Username", Common.EncryptString(user, Common.SystemPassCode))
        RegistryHelper.SetValue("Password", Common.EncryptString(password, Common.SystemPassCode))
    End Sub

    ''' <summary>
    ''' Logs the session in as the login form does, for tests that begin behind the licence check.
    ''' </summary>
    Protected Shared Sub LogIn(user As String, password As String)
        StoreCredentials(user, password)
        Common.SessionUsername = RegistryHelper.GetValue("Username")
        Common.SessionPassword = RegistryHelper.GetValue("Password")
    End Sub

    Protected ReadOnly Property Addin As AddinModule
        Get
            Return CType(Host.AddinModule, AddinModule)
        End Get
    End Property

    Protected Function Control(name As String) As AddinExpress.MSO.ADXControl
        Return CType(Member(Addin, name), AddinExpress.MSO.ADXControl)
    End Function

    Protected Function Cell(address As String) As String
        Return CStr(Host.Application.Range(address).Text)
    End Function

    Protected Shared Function Member(target As Object, name As String) As Object
        Dim flags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim prop = target.GetType().GetProperty(name, flags)
        If prop IsNot Nothing Then Return prop.GetValue(target)
        Return target.GetType().GetField(name, flags).GetValue(target)
    End Function

    Protected Shared Sub SetMember(target As Object, name As String, value As Object)
        target.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(target, value)
    End Sub

    ''' <summary>
    ''' Calls a function of XLLModule1's XLLContainer, where the worksheet functions and their helpers are.
    ''' </summary>
    Protected Shared Function Udf(name As String, ParamArray args() As Object) As Object
        Dim container = GetType(XLLModule1).GetNestedType("XLLContainer", BindingFlags.NonPublic)
        Return container.GetMethod(name, BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(Nothing, args)
    End Function

    Protected Shared Function CallPrivate(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, args)
    End Function

End Class

''' <summary>
''' Drives the modal dialogs an action opens: each one, in order, is handed to the next handler and
''' recorded as its title (and, for a message box, ": " and its text). A dialog left without a
''' handler is closed.
''' </summary>
Public NotInheritable Class Dialogs

    Public Shared Function Drive(action As Action, ParamArray handlers() As Action(Of Form)) As List(Of String)
        Dim queue As New Queue(Of Action(Of Form))(handlers)
        Dim seen As New HashSet(Of Form)
        Dim shown As New List(Of String)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    Dim dialog = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso Not seen.Contains(f))
                    If dialog Is Nothing Then Return
                    seen.Add(dialog)
                    Dim text = TryCast(dialog.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(dialog), String)
                    shown.Add(dialog.Text & If(text Is Nothing, "", ": " & text))
                    ' Run outside the tick, so that a dialog the handler opens gets its own turn.
                    Dim handler As Action(Of Form) = If(queue.Count > 0, queue.Dequeue(), Sub(d) d.Close())
                    dialog.BeginInvoke(New Action(Sub() handler(dialog)))
                End Sub
            timer.Start()
            action()
        End Using
        Return shown
    End Function

    ''' <summary>
    ''' Clicks the button of a message box or form whose text is caption (an & ignored).
    ''' </summary>
    Public Shared Sub Press(dialog As Form, caption As String)
        Dim button = All(dialog).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = caption)
        button.PerformClick()
    End Sub

    Public Shared Function Find(Of T As Control)(dialog As Form, name As String) As T
        Return All(dialog).OfType(Of T)().First(Function(c) c.Name = name)
    End Function

    Private Shared Function All(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(All(c)))
    End Function

End Class
