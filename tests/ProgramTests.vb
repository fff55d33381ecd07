Imports System.Reflection
Imports Stripemaster

''' <summary>
''' Starts the program's main window in a fresh working folder, as the start command does.
''' </summary>
Public MustInherit Class ProgramTests
    Implements IDisposable
    Protected ReadOnly work As String = Path.Combine(Path.GetTempPath(), "sm-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly main As Form1
    Protected ReadOnly dialogs As New DialogAnswerer()
    ' The system's number format, which a test may change to another's.
    Private ReadOnly culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
    Protected Shared ReadOnly data As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "instrument", "data"))

    Protected Sub New()
        Directory.CreateDirectory(work)
        ' Mono's file dialog remembers its last folder here and stalls when that folder is gone.
        File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".mono", "mwf_config"))
        Directory.SetCurrentDirectory(work)
        SM2Cdetected = False
        SM2Qddetected = False
        log_info_string = " "
        main = New Form1()
        main.Show()
        Application.DoEvents()
    End Sub

    Protected Function Tabs() As List(Of String)
        Return main.TabControl1.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text).ToList()
    End Function

    Protected Function Grid(name As String) As DataGridView
        Return main.TabControl1.SelectedTab.Controls.Cast(Of Control)().OfType(Of DataGridView)().First(Function(g) g.Name = name)
    End Function

    Protected Sub OpenFile(file As String)
        dialogs.FilePath = file
        main.Button4.PerformClick()
    End Sub

    Protected Sub SaveAs(file As String, type As Integer)
        dialogs.FilePath = file
        dialogs.FileType = type
        main.Button5.PerformClick()
    End Sub

    ''' <summary>
    ''' Shows one of the program's dialogs and lets act use it before it is closed, with OK where it has one.
    ''' </summary>
    Protected Sub UseDialog(button As Button, act As Action(Of Form))
        dialogs.OnForm = Sub(f)
                             dialogs.OnForm = Nothing
                             Try
                                 act(f)
                             Finally
                                 If f.AcceptButton Is Nothing Then f.Close() Else f.AcceptButton.PerformClick()
                             End Try
                         End Sub
        button.PerformClick()
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        dialogs.Dispose()
        main.Close()
        main.Dispose()
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Threading.Thread.CurrentThread.CurrentCulture = culture
    End Sub
End Class
