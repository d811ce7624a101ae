' The forms of one process share its message loop and its list of open forms: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Shows a real form, fills its controls by name and presses its buttons; closes the message boxes that a click opens and keeps their texts.</summary>
Public Class FormDriver
    Implements IDisposable

    Public ReadOnly Form As Form
    Public ReadOnly Messages As New List(Of String)
    Private WithEvents Closer As New Timer With {.Interval = 50}

    Public Shared Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    Public Sub New(form As Form)
        Me.Form = form
        form.Show()
        Application.DoEvents()
    End Sub

    Public Function Find(Of T As Control)(name As String) As T
        Return CType(Form.Controls.Find(name, True)(0), T)
    End Function

    Public Sub SetText(name As String, value As String)
        Find(Of Control)(name).Text = value
    End Sub

    Public Function GetText(name As String) As String
        Return Find(Of Control)(name).Text
    End Function

    ''' <summary>Answers the form's file dialog as a user's choice does: its FileOk handler runs.</summary>
    Public Sub PickFile(dialogName As String, path As String)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim dialog = CType(Form.GetType().GetProperty(dialogName, flags).GetValue(Form), FileDialog)
        dialog.FileName = path
        GetType(FileDialog).GetMethod("OnFileOk", flags).Invoke(dialog, {New ComponentModel.CancelEventArgs()})
    End Sub

    Public Sub Click(name As String)
        Dim button = Find(Of Button)(name)
        Dim page = TryCast(button.Parent, TabPage)
        If page IsNot Nothing Then CType(page.Parent, TabControl).SelectedTab = page
        Closer.Start()
        button.PerformClick()
        Closer.Stop()
        Application.DoEvents()
    End Sub

    Private Sub Closer_Tick(sender As Object, e As EventArgs) Handles Closer.Tick
        For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
            If open IsNot Form Then
                ' Mono's message box draws its text, kept in a private field.
                Dim text = open.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Messages.Add(If(text Is Nothing, open.Text, CStr(text.GetValue(open))))
                open.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Closer.Dispose()
        Form.Close()
        Form.Dispose()
    End Sub
End Class
