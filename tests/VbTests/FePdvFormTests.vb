Imports fe_pdv_form

' fe_pdv_form (012): the whole program runs in Form1's constructor; the test reads the window when it
' shows and ends the program with "Chiudi applicazione", as a user does.
Public Class FePdvFormTests
    Inherits WorkFolder

    <Fact>
    Public Sub TheNotifierShowsTheErroreLinesOfALog()
        File.WriteAllLines(mainDir & "info_applicazione.txt", {"Versione: 1.0.0", "Avvio automatico: false"})
        WriteConfig("demo")
        Directory.CreateDirectory(mainDir & "dirLog")
        File.WriteAllLines(mainDir & "dirLog/log_file_invio_2024-01.txt", {"Info generali:", "Errore, il file: grande.xml e' maggiore di 4MB", "Operazione completata!!"})
        Dim shown As String = Nothing, listed As String() = Nothing
        ' The Form1 constructor does not return until the program ends, so the window is read from
        ' an Idle handler. The shown check makes it act only once, and the close click is what
        ' lets the constructor return.
        Dim onIdle As EventHandler =
            Sub(s, e)
                Dim form = Application.OpenForms.OfType(Of Form1)().FirstOrDefault()
                If form Is Nothing OrElse Not form.Visible OrElse shown IsNot Nothing Then Return
                shown = form.Controls("errorLabel").Text
                listed = CType(form.Controls("listBox1"), ListBox).Items.Cast(Of String).ToArray()
                form.ButtonCloseAppClick(Nothing, EventArgs.Empty)
            End Sub
        AddHandler Application.Idle, onIdle
        Try
            ' The constructor blocks here until the Idle handler clicks "Chiudi applicazione".
            Dim program As New Form1
        Finally
            ' The handler is removed even if the constructor throws, so it cannot fire during
            ' later tests.
            RemoveHandler Application.Idle, onIdle
        End Try

        Assert.Equal("Errore, il file: grande.xml e' maggiore di 4MB", shown)
        ' Only the one error line from the log should appear in the list, whether it is written as
        ' "ERRORE" or "Errore".
        Assert.Equal(1, listed.Count(Function(l) l.Contains("ERRORE") Or l.Contains("Errore")))
        Assert.Equal("3", File.ReadAllLines(Directory.GetFiles(mainDir & "dirLog/configLog").Single()).First())
    End Sub
End Class
