Imports System.Reflection
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal windows a job opens, as a user would: a file dialog gets FilePath and the
''' file type FileType (1-based, 0 keeps it), a message box is read into Messages and answered
''' with MessageAnswer, and any other modal form is handed to OnForm.
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Public FilePath As String
    Public FileType As Integer
    Public MessageAnswer As String = "OK"
    Public OnForm As Action(Of Form)
    Private ReadOnly ticker As New Timer With {.Interval = 100}
    ' Forms being answered, so that a nested tick leaves them alone.
    Private ReadOnly answering As New HashSet(Of Form)

    Public Sub New()
        AddHandler ticker.Tick, AddressOf Answer
        ticker.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal OrElse Not f.Visible OrElse Not answering.Add(f) Then Continue For
            Dim kind As String = f.GetType().Name
            If kind = "MessageBoxForm" Then
                Messages.Add(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                Dim buttons = f.Controls.OfType(Of Button)()
                Dim choice = buttons.FirstOrDefault(Function(b) b.Text = MessageAnswer)
                If choice Is Nothing Then choice = buttons.First()
                choice.PerformClick()
            ElseIf kind = "DialogForm" Then
                Dim combos = f.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).ToList()
                If FileType > 0 Then combos(0).SelectedIndex = FileType - 1
                combos(1).Text = FilePath
                f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
            ElseIf OnForm IsNot Nothing Then
                ' A busy timer does not tick again, so windows that OnForm's job opens need another.
                Dim nested As New Timer With {.Interval = 100}
                AddHandler nested.Tick, AddressOf Answer
                nested.Start()
                Try
                    OnForm(f)
                Finally
                    nested.Dispose()
                    answering.Remove(f)
                End Try
                Continue For
            End If
            answering.Remove(f)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ticker.Dispose()
    End Sub

    ''' <summary>
    ''' Lets the message loop run until done() holds or seconds pass.
    ''' </summary>
    Public Shared Function WaitFor(done As Func(Of Boolean), Optional seconds As Double = 10) As Boolean
        Dim limit = DateTime.Now.AddSeconds(seconds)
        While Not done() AndAlso DateTime.Now < limit
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return done()
    End Function
End Class
