Imports config_fe_pdv
Imports fe_pdv

' config_fe_pdv (017): its MainForm filled in and saved with "Salva Configurazione", as a user does.
Public Class ConfigFePdvTests
    Inherits WorkFolder

    Private Function FilledForm(sleepTime As String, ParamArray moreFields() As String) As MainForm
        File.WriteAllLines(mainDir & "info_applicazione.txt", {"Versione: 1.0.0", "Avvio automatico: false"})
        Dim form As New MainForm
        form.Show()
        For Each field In {"url=127.0.0.1:2121", "utente=fepdv", "password=fepdv", "pdvNome=Produttore", "pdvCofis=PRDPDV80A01H501U",
                           "pdvPiva=01234567890", "azNome=L'Azienda", "azCofis=DMOZND80A01H501U", "azPiva=09876543210", "azEnv=prova",
                           "swNome=fe_pdv", "swVer=1.0", "swProd=Produttore", "dirDocUl1=C:\fatt_elett\invio", "tipoDoc1=FATTURA", "sleepTime=" & sleepTime}.Concat(moreFields)
            ' The control is looked up by the text before the first "=" and gets everything after
            ' it, so a value that itself contains "=" would stay whole.
            Dim control = form.Controls(field.Split("="c)(0)), value = field.Substring(field.IndexOf("="c) + 1)
            ' Checkboxes take the value through CBool, as in "flagDownload=True"; every other
            ' control just gets its Text set.
            If TypeOf control Is CheckBox Then CType(control, CheckBox).Checked = CBool(value) Else control.Text = value
        Next
        ' Button2Click is the "Salva Configurazione" handler, so it runs the validation and the
        ' save exactly as a click would.
        form.Button2Click(Nothing, EventArgs.Empty)
        Return form
    End Function

    <Fact>
    Public Sub ASavedConfigIsReadBackByFePdv()
        ' The form is closed right after the save, so everything checked below comes from the file
        ' the save wrote.
        FilledForm("45").Close()

        Dim config = mainDir & "config_prova.php"
        Dim reader As New Motore
        Assert.Equal("C:\fatt_elett\invio", reader.GetSettingItem(config, "$dirdocul1"))
        Assert.Equal("L'Azienda", reader.GetSettingItem(config, "$aznome"))
        ' The 45 typed into sleepTime comes back as 2700000, which is 45 × 60000.
        Assert.Equal("2700000", reader.GetSettingItem(config, "$sleeptime"))
        Assert.Equal("N", reader.GetSettingItem(config, "$avvioauto"))
        ' Only one upload row (dirDocUl1/tipoDoc1) is filled, so the count of upload rows is 1.
        Assert.Equal("1", reader.GetSettingItem(config, "$numtextboxul"))
        Dim lines = File.ReadAllLines(config)
        ' The timestamp row is expected to be the very last line of the file, not merely present
        ' somewhere in it.
        Assert.StartsWith("$ultimaesecuzione", lines.Last())
        Assert.True(IsDate(reader.GetSettingItem(config, "$ultimaesecuzione")))
        Assert.True(Directory.Exists(mainDir & "invio"))
    End Sub

    <Theory>
    <InlineData("dirDocUl1=C:\fatt_elett\blocco\invio")>
    <InlineData("flagDownload=True", "dirDocDl1=C:\fatt_elett\blocco\ricevute", "dirDocDl2=C:\fatt_elett\esiti")>
    Public Sub AFolderThatCannotBeCreatedStopsTheSave(ParamArray fields() As String)
        ' A plain file named "blocco" sits where a parent folder is needed, so creating any folder
        ' below C:\fatt_elett\blocco\ fails.
        File.WriteAllText(mainDir & "blocco", "a file where the folder's parent should be")
        ' The extra fields are applied after the defaults, so the first case replaces the default
        ' dirDocUl1 with a path under blocco.
        Dim form = FilledForm("45", fields)

        Dim messages = CType(form.Controls("info_listBox"), ListBox).Items.Cast(Of String)
        Assert.Contains(messages, Function(line) line.StartsWith("- ATTENZIONE, creazione cartella non riuscita: C:\fatt_elett\blocco\"))
        Assert.Contains("ERRORE SALVATAGGIO", messages)
        ' When a folder cannot be created, no config_prova.php is written at all.
        Assert.False(File.Exists(mainDir & "config_prova.php"))
        form.Close()
    End Sub

    <Fact>
    Public Sub AnIntervalUnder30MinutesIsRefused()
        ' 20 is below the minimum of 30 minutes, so the save is refused before any file is
        ' written.
        Dim form = FilledForm("20")

        Assert.Contains("Errore, il campo 'Intervallo (delay) invio/ricezione (Min)' deve essere un numero >= 30.", CType(form.Controls("info_listBox"), ListBox).Items.Cast(Of String))
        Assert.False(File.Exists(mainDir & "config_prova.php"))
        form.Close()
    End Sub
End Class
