Partial Public Class MainForm
    Inherits Form

    ' dichiarazione degli elementi della form


    '/* creo la connessione ftp con le configurazione inserite */

    Sub checkConnessione()
        Dim fileRemote As String
        Dim reqFTP As System.Net.FtpWebRequest = Nothing
        Dim fileFTPRemote As System.Net.FtpWebResponse = Nothing
        If Microsoft.VisualBasic.Right(ftpAddress, 1) <> "/" Then
            ftpAddress = ftpAddress & "/"
        End If
        fileRemote = ftpAddress & "send/fe/"
        reqFTP = DirectCast(System.Net.FtpWebRequest.Create(fileRemote), System.Net.FtpWebRequest)

        With reqFTP
            .Credentials = New System.Net.NetworkCredential(ftpUser, ftpPassword)
            ' Listing the folder tests the credentials and that send/fe exists. The listing itself
            ' is never read.
            .Method = System.Net.WebRequestMethods.Ftp.ListDirectory
            ' Close the control connection after this single test request.
            .KeepAlive = False
            .Proxy = Nothing
        End With

        Try
            fileFTPRemote = DirectCast(reqFTP.GetResponse(), System.Net.FtpWebResponse)
            ' On failure only successSave is cleared, and connessioneRiuscita keeps whatever value
            ' it had before.
            connessioneRiuscita = True
        Catch ex As Exception
            info_listBox.Items.Add("Problemi di connessione FTP. " & ex.Message)
            successSave = False
        Finally
            ' The response is Nothing when GetResponse threw, so only a response that was opened
            ' gets closed.
            If fileFTPRemote IsNot Nothing Then
                fileFTPRemote.Close()
                fileFTPRemote.Dispose()
            End If
        End Try
    End Sub

    'check obligatory values based on the user in order to save in DB2 only if these fields are filled
    Public Function checkObligatoryDate()

        ' Or evaluates every field. A field holding only spaces counts as filled. The function
        ' returns no value, and its outcome is only that successSave may be set to False.
        If ((url.Text = "") Or (utente.Text = "") Or (password.Text = "") Or (pdvNome.Text = "") Or (pdvCofis.Text = "") Or (pdvPiva.Text = "") Or (azNome.Text = "") Or (azCofis.Text = "") Or (azPiva.Text = "") Or (azEnv.Text = "") Or (swNome.Text = "") Or (swVer.Text = "") Or (swProd.Text = "")) Then
            info_listBox.Items.Add("- Complilare tutti i campi obbligatori!")
            successSave = False
        End If

    End Function

    '/*bottone AGGIUNGI FIELD DOC DL */
    Public Sub buttonAddFieldDocDlClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim removeDl As Boolean = False 'uso la funzione sia per aggiungere che per togliere il field DocUl
        addRemoveFieldDocDl(removeDl)
    End Sub

    '/*bottone rimuovi FIELD DOC DL */
    Public Sub buttonRemoveFieldDocDlClick(ByVal sender As Object, ByVal e As EventArgs) 'uso la funzione sia per aggiungere che per togliere il field DocUl
        Dim removeDl As Boolean = True
        addRemoveFieldDocDl(removeDl)
    End Sub


    '/*bottone AGGIUNGI FIELD DOC ul */
    Public Sub buttonAddFieldDocUlClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim removeUl As Boolean = False 'uso la funzione sia per aggiungere che per togliere il field DocUl
        addRemoveFieldDocUl(removeUl)
    End Sub

    '/*button rimuovi FIELD DOC ul */
    Public Sub buttonRemoveFieldDocUlClick(ByVal sender As Object, ByVal e As EventArgs) 'uso la funzione sia per aggiungere che per togliere il field DocUl
        'aggiorno i field
        Dim removeUl As Boolean = True
        addRemoveFieldDocUl(removeUl)
    End Sub

    '              ***************           FUNZIONI DI SUPPORTO        ****************  '

    Public Sub addRemoveFieldDocUl(ByVal removeUl As Object)

        Dim i As Integer = 1
        Dim listControlNameUtente As New List(Of Object)
        Dim listControlNamePwd As New List(Of Object)
        Dim listControlNameTipoDoc As New List(Of Object)
        Dim listControlNameCartella As New List(Of Object)

        Try
            ' Row n has controls named dirDocUln, tipoDocn, nomeUtenteUln and pwdUln. They sit at
            ' list index n-1. With numTextBoxUl = 0 nothing happens.
            For i = 1 To numTextBoxUl
                listControlNameCartella.Add("dirDocUl" & i)
                listControlNameTipoDoc.Add("tipoDoc" & i)
                listControlNameUtente.Add("nomeUtenteUl" & i)
                listControlNamePwd.Add("pwdUl" & i)
            Next

            For i = 1 To numTextBoxUl
                ' Scan from the highest row down and hide the first visible row whose folder and
                ' document type are empty, even if a filled row comes after it. Index 0 (row 1) is
                ' never hidden. User and password are cleared whether filled or not.
                If ((removeUl And Not i = numTextBoxUl) And ((Me.Controls.Item(listControlNameCartella.Item(numTextBoxUl - i)).Visible = True) And (Me.Controls.Item(listControlNameCartella.Item( _
                                  numTextBoxUl - i)).text = "") And _
                                 (Me.Controls.Item(listControlNameTipoDoc.Item(numTextBoxUl - i)).Visible = True) And (Me.Controls.Item(listControlNameTipoDoc.Item(numTextBoxUl - i)).text = ""))) Then
                    'scorro al contrario i field e nascondo l'ultima riga visibile rimasta vuota
                    Me.Controls.Item(listControlNameCartella.Item(numTextBoxUl - i)).Visible = False
                    Me.Controls.Item(listControlNameTipoDoc.Item(numTextBoxUl - i)).Visible = False
                    Me.Controls.Item(listControlNameCartella.Item(numTextBoxUl - i)).text = ""
                    Me.Controls.Item(listControlNameTipoDoc.Item(numTextBoxUl - i)).text = ""
                    Me.Controls.Item(listControlNameUtente.Item(numTextBoxUl - i)).Visible = False
                    Me.Controls.Item(listControlNameUtente.Item(numTextBoxUl - i)).text = ""
                    Me.Controls.Item(listControlNamePwd.Item(numTextBoxUl - i)).Visible = False
                    Me.Controls.Item(listControlNamePwd.Item(numTextBoxUl - i)).text = ""
                    ' Only one row changes per click.
                    Exit For


                ElseIf ((removeUl = False) AndAlso (i < numTextBoxUl) AndAlso (Me.Controls.Item(listControlNameCartella(i)).Visible = False)) Then
                    'se viene aggiunta una nuova message box e allo stesso tempo esistono delle messageBox nascoste faccio comparire le prime
                    'che trovo dall'indice di aggiunta
                    Me.Controls.Item(listControlNameCartella(i)).Visible = True
                    'aggiungo anche asteriscato sull'utente
                    Me.Controls.Item(listControlNameTipoDoc.Item(i)).Visible = True
                    Me.Controls.Item(listControlNameUtente.Item(i)).Visible = True
                    Me.Controls.Item(listControlNamePwd.Item(i)).Visible = True
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' Errors, including a missing control name, go only to the console and not to
            ' info_listBox.
            Console.WriteLine("Errore nella creazione delle textBox ,  " & ex.Message)
        End Try
    End Sub

End Class
