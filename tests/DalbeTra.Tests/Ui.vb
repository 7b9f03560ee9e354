Imports System.Reflection
Imports System.Threading

''' <summary>
''' Test helper: reaches the forms' own controls and handlers (Friend and Private to the program),
''' and pumps the messages of the test's thread while waiting.
''' </summary>
Friend Module Ui
    Private Const Members As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>A control (designer property) or a field of a form.</summary>
    Function [Get](owner As Object, name As String) As Object
        Dim p = owner.GetType().GetProperty(name, Members)
        Return If(p IsNot Nothing, p.GetValue(owner), owner.GetType().GetField(name, Members).GetValue(owner))
    End Function

    Sub [Set](owner As Object, name As String, value As Object)
        owner.GetType().GetField(name, Members).SetValue(owner, value)
    End Sub

    Function [Call](owner As Object, method As String, ParamArray args() As Object) As Object
        Return owner.GetType().GetMethod(method, Members).Invoke(owner, args)
    End Function

    ''' <summary>Runs an event handler as the control named sender would.</summary>
    Sub Click(owner As Object, handler As String, Optional sender As String = Nothing)
        [Call](owner, handler, If(sender Is Nothing, Nothing, [Get](owner, sender)), EventArgs.Empty)
    End Sub

    Sub Type(owner As Object, control As String, text As String)
        CType([Get](owner, control), Control).Text = text
    End Sub

    ''' <summary>Answers a file dialog with the file.</summary>
    Sub ChooseFile(dialog As Form, file As String)
        AllControls(dialog).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
        CType(dialog.AcceptButton, Button).PerformClick()
    End Sub

    Private Function AllControls(control As Control) As IEnumerable(Of Control)
        Return {control}.Concat(control.Controls.Cast(Of Control)().SelectMany(AddressOf AllControls))
    End Function

    ''' <summary>Pumps messages until done is True; False after the timeout.</summary>
    Function WaitFor(done As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim clock = Stopwatch.StartNew()
        Do Until done()
            If clock.Elapsed.TotalSeconds > seconds Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return True
    End Function
End Module

''' <summary>
''' Test helper: while it lives, answers each modal dialog that the code opens on this thread (a
''' timer of the thread's message loop, which runs inside the dialog's own loop). Message boxes get
''' the given result; another dialog is handed to answer. The messages shown are kept.
''' </summary>
Friend NotInheritable Class Dialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly _result As DialogResult
    Private ReadOnly _answer As Action(Of Form)
    Private ReadOnly _answered As New HashSet(Of Form)
    Private WithEvents _timer As New Windows.Forms.Timer With {.Interval = 50}

    Public Sub New(Optional result As DialogResult = DialogResult.OK, Optional answer As Action(Of Form) = Nothing)
        _result = result
        _answer = answer
        _timer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs) Handles _timer.Tick
        For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible AndAlso _answered.Add(f)).ToList()
            Dim text = dialog.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            If text IsNot Nothing Then
                Messages.Add(CStr(text.GetValue(dialog)))
                dialog.DialogResult = _result
            Else
                _answer(dialog)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class
