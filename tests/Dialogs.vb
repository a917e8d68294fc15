Imports System.Reflection

''' <summary>
''' Answers the dialogs and message boxes that the program opens while a test drives it: a timer
''' on the test's thread hands each newly shown form to the next answer, in order, and keeps the
''' text of every form it saw.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Private ReadOnly timer As New Timer With {.Interval = 50}
    Private ReadOnly answers As Queue(Of Action(Of Form))
    Private ReadOnly known As New HashSet(Of Form)
    ''' <summary>The title and texts of each form answered, in order.</summary>
    Public ReadOnly Seen As New List(Of String)
    ''' <summary>The first exception an answer met; its form is closed and Dispose throws it.</summary>
    Private failure As Exception

    Public Sub New(ByVal ParamArray answers() As Action(Of Form))
        For Each f As Form In Application.OpenForms
            known.Add(f)
        Next
        Me.answers = New Queue(Of Action(Of Form))(answers)
        AddHandler timer.Tick, AddressOf Tick
        timer.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim forms As List(Of Form)
        Try
            forms = Application.OpenForms.Cast(Of Form).ToList()
        Catch ex As InvalidOperationException
            Return ' the search's thread opened or closed a message box meanwhile; the next tick looks again
        End Try
        For Each f As Form In forms
            If known.Contains(f) OrElse Not f.Visible Then Continue For
            known.Add(f)
            Dim texts = f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).
                Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))
            Seen.Add(f.Text & "|" & String.Join("|", texts))
            ' Run after this tick, so that a dialog the answer opens gets its own ticks.
            Dim answer As Action(Of Form) = If(answers.Count > 0, answers.Dequeue(), Sub(x) If x.Modal Then x.Close())
            f.BeginInvoke(New Action(Of Action(Of Form), Form)(AddressOf Run), answer, f)
        Next
    End Sub

    Private Sub Run(ByVal answer As Action(Of Form), ByVal f As Form)
        Try
            answer(f)
        Catch ex As Exception
            If failure Is Nothing Then failure = ex
            f.Close()
        End Try
    End Sub

    ''' <summary>Clicks the button with this text on the form.</summary>
    Public Shared Function Click(ByVal text As String) As Action(Of Form)
        Return Sub(f) Find(f, text).PerformClick()
    End Function

    ''' <summary>Closes the form with this result, as its button would.</summary>
    Public Shared Function Answer(ByVal result As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = result
    End Function

    Public Shared Function Find(ByVal parent As Control, ByVal text As String) As Button
        For Each c As Control In parent.Controls
            If TypeOf c Is Button AndAlso c.Text = text Then Return CType(c, Button)
            Dim inner As Button = Find(c, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
        If failure IsNot Nothing Then Throw New InvalidOperationException("An answer failed: " & failure.Message, failure)
    End Sub
End Class
