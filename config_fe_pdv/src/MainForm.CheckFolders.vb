' Checks the folder settings typed on the form before they are kept, writing each problem as a
' line in info_listBox and setting successSave to False. After a connection check, it lists the
' send/fe/ folder on the FTP server. It then walks the numbered upload rows and, when the download
' flag is checked, the numbered download rows, finding each row's text boxes by name. For each
' filled row, the local or network path is screened for illegal characters, a network host is
' pinged and may be connected with net use, and a missing folder is created; download rows also
' have their FTP subfolder listed. Rows that are only partly filled, or filled while download is
' off, are reported instead.
Imports System.Threading
Imports System.IO
Imports System.Net
Imports System.Diagnostics
Imports Microsoft.VisualBasic


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The result is left in successSave, which starts True and is set to False by each problem
    ''' found, while info_listBox collects the matching messages. Nothing beyond clearing the list
    ''' happens when connessioneRiuscita is false after checkConnessione.
    ''' </summary>
    Function checkExistenceDir()
        ' Messages from an earlier run are cleared so the list shows only this check.
        info_listBox.Items.Clear()
        successSave = True
        checkConnessione()
        If connessioneRiuscita Then
            ' request and response are declared once and reused later for the FTP check of each
            ' download row.
            Dim request As System.Net.FtpWebRequest = Nothing
            Dim response As FtpWebResponse = Nothing
            Dim cartella As String
            'Creo tutte le stringhe e le liste che mi servono
            Dim listNameDirDl = New List(Of Object)
            ' The lists hold control names, not controls; entry i-1 is the name for row i, so the
            ' upload folder box of row 3 is "dirDocUl3".
            Dim listDirFtpDl = New List(Of Object)
            Dim listNameDirUl = New List(Of Object)
            Dim i As Integer
            Dim dirText As String
            Dim listUserNameUl = New List(Of Object)
            Dim listPasswordUl = New List(Of Object)
            Dim listtTipoDoc = New List(Of Object)
            Dim listtDirFtpUl = New List(Of Object)
            Dim listUserNameDl = New List(Of Object)
            Dim listPasswordDl = New List(Of Object)
            ' These flags record that net use was started for a row, so the matching Finally
            ' closes myProcess only in that case.
            Dim flagCreateFolder As Boolean
            Dim flagCreateFolderDl As Boolean
            ' One Process object is reused for every net use call in both loops.
            Dim myProcess As Process = New Process

            'Lancio controllo esistenza Dir FTP con i controlli
            If Strings.Right(ftpAddress, 1) <> "/" Then
                ' The trailing slash is added to the shared ftpAddress itself, so later URLs built
                ' from it, including the download checks below, can append relative folders
                ' directly.
                ftpAddress = ftpAddress & "/"
            End If
            cartella = ftpAddress & "send/fe/"

            ' A ListDirectory request only tests that the folder exists and can be reached with
            ' ftpUser and ftpPassword; the listing itself is never read.
            request = DirectCast(WebRequest.Create(cartella), FtpWebRequest)
            With request
                .Credentials = New NetworkCredential(ftpUser, ftpPassword)
                .Method = WebRequestMethods.Ftp.ListDirectory
                ' With Proxy set to Nothing the request goes straight to the server instead of
                ' through a configured proxy.
                .Proxy = Nothing
            End With
            Try

                ' GetResponse throws when the server rejects the folder or the login, and the
                ' Catch turns that into a message; the local rows are still checked afterwards.
                response = DirectCast(request.GetResponse(), FtpWebResponse)  'apertura connessione 
            Catch ex As Exception
                info_listBox.Items.Add("'/send/fe/' in FTP non trovato, contattare l'amministratore del server ,  " & ex.Message)
                successSave = False

            Finally
                ' response stays Nothing when GetResponse threw, so it is tested before closing.
                If response IsNot Nothing Then
                    response.Close()
                    response.Dispose()
                End If
            End Try

            ' Each row number from 1 to numTextBoxUl needs controls with these names directly on
            ' the form, because they are looked up by name in Me.Controls.
            For i = 1 To numTextBoxUl
                listNameDirUl.Add("dirDocUl" & CStr(i))
                listtTipoDoc.Add("tipoDoc" & CStr(i))
                listUserNameUl.Add("nomeUtenteUl" & CStr(i))
                listPasswordUl.Add("pwdUl" & CStr(i))

                ' A row gets the full checks only when both its folder and its document type are
                ' filled and both boxes are visible; any other state goes to the ElseIf at the end
                ' of this block.
                If Me.Controls.Item(listNameDirUl(i - 1)).text <> "" And Me.Controls.Item(listtTipoDoc(i - 1)).text <> "" And Me.Controls.Item(listNameDirUl(i - 1)).Visible = True And Me.Controls.Item(listtTipoDoc(i - 1)).Visible = True Then
                    dirText = Me.Controls.Item(listNameDirUl(i - 1)).text
                    'Qua sotto, porzione di codice per creare la cartella
                    If dirText = "" Then
                        info_listBox.Items.Add("- Errore, TextBox Upload vuota")
                        successSave = False

                    ElseIf dirText.Contains("/") Or dirText.Contains("<") Or dirText.Contains(">") Or dirText.Contains("|") Or dirText.Contains("?") Or dirText.Contains("*") Then
                        ' Backslash and colon are accepted because drive and network paths need
                        ' them; forward slash and < > | ? * are refused.
                        info_listBox.Items.Add("- ATTENZIONE, TextBox Upload " & i & " contiene caratteri illegali")
                        successSave = False
                        ' Leaving here skips the remaining upload rows and the whole download
                        ' section.
                        Exit Function
                    Else
                        ' Reset for each row so the Finally below closes myProcess only if net use
                        ' ran for this row.
                        flagCreateFolder = False
                        Try
                            ' Paths of two characters or fewer, such as "C:", get the "percorso
                            ' errato" message instead.
                            If dirText.Length > 2 Then
                                ' Visual Basic strings have no escapes, so "\\" is two literal
                                ' backslashes and this branch handles network paths such as
                                ' "\\srv\share\docs".
                                If dirText.Contains("\\") Then 'mappo condivisioa disco di rete
                                    Dim driveName As Object
                                    driveName = Me.Controls.Item(listNameDirUl(i - 1)).text
                                    Dim infoStart As New ProcessStartInfo
                                    Dim len As Integer, param As String, indL As Integer
                                    Dim driveNamePath As String
                                    ' Host extraction traced for "\\srv\share\docs" (16
                                    ' characters): a trailing backslash makes 17 characters, Right
                                    ' with len - 1 = 15 drops the two leading backslashes to give
                                    ' "srv\share\docs\", and Left up to the first backslash leaves
                                    ' "srv". When the path already ends in a backslash, len is
                                    ' reduced by one instead, giving the same result.
                                    len = driveName.Length
                                    If Strings.Right(CStr(driveName), 1) <> "\" Then
                                        driveNamePath = driveName & "\"
                                    Else
                                        driveNamePath = CStr(driveName)
                                        len = len - 1
                                    End If
                                    param = Strings.Right(driveNamePath, len - 1)
                                    indL = param.IndexOf("\")
                                    param = Strings.Left(param, indL)
                                    ' An unreachable host ends the whole method with a message,
                                    ' and no folder is created.
                                    If My.Computer.Network.Ping(param) Then

                                        'multiple ud ul, nameUser=TextBox vuota: standard network
                                        If Me.Controls.Item(listUserNameUl(i - 1)).text <> "" Then
                                            Dim pwd As Object, userName As Object
                                            userName = Me.Controls.Item(listUserNameUl(i - 1)).text
                                            pwd = Me.Controls.Item(listPasswordUl(i - 1)).text

                                            ' net use connects to the c$ share of the pinged host,
                                            ' not to the share typed in the box, using this row's
                                            ' user name and password.
                                            infoStart.FileName = "net"
                                            ' Builds a command like: use "\\srv\c$"
                                            ' /USER:"u" "p". Double quotes are removed from the
                                            ' path, user and password so none of them can close
                                            ' the quoting early.
                                            infoStart.Arguments = "use ""\\" & Replace(param, """", "") & "\c$"" /USER:""" & Replace(CStr(userName), """", "") & """ """ & Replace(CStr(pwd), """", "") & """"
                                            infoStart.WindowStyle = ProcessWindowStyle.Hidden
                                            infoStart.CreateNoWindow = True
                                            myProcess.StartInfo = infoStart
                                            myProcess.Start()
                                            ' Set right after Start so the Finally closes the
                                            ' process even if the wait that follows fails.
                                            flagCreateFolder = True

                                            ' The net use process is waited on so the share is
                                            ' connected before Directory.Exists looks at the path.
                                            myProcess.WaitForExit()

                                        End If

                                    Else
                                        info_listBox.Items.Add("- ATTENZIONE, cartella download di rete offline o inesistente: " & param)
                                        successSave = False
                                        Exit Function

                                    End If

                                End If 'fine branch rete

                                ' For a rooted path such as "C:\docs" or "\\srv\share",
                                ' Path.Combine returns dirText unchanged, so the existence test
                                ' looks at the typed path; creation is tried only when the path
                                ' has a drive or network prefix.
                                If Not Directory.Exists(Path.Combine(Environment.CurrentDirectory, dirText)) And (dirText.Contains(":\") Or dirText.Contains("\\")) Then

                                    Try
                                        ' CreateDirectory also creates any missing parent folders
                                        ' along the path.
                                        My.Computer.FileSystem.CreateDirectory(dirText)
                                        info_listBox.Items.Add("- ATTENZIONE, TextBox Upload " & i & " Percorso cartella locale non trovato, cartella creata in: ")
                                        info_listBox.Items.Add(dirText)
                                    Catch ex As Exception
                                        ' A 3-character path such as "C:\" is a drive root, so a
                                        ' failure to create it is not listed. A failed creation
                                        ' sets successSave to False.
                                        If dirText.Length <> 3 Then
                                            info_listBox.Items.Add("- ATTENZIONE, creazione cartella non riuscita: " & dirText & " ,  " & ex.Message)
                                        End If
                                        successSave = False

                                    End Try

                                ElseIf Not (dirText.Contains(":\") Or dirText.Contains("\\")) Then
                                    ' A relative path such as "docs" is rejected rather than
                                    ' created under the current directory.
                                    info_listBox.Items.Add("- TextBox Upload " & i & " Percorso inesistente, specificare almeno l'unita' del disco")
                                    successSave = False

                                End If

                            Else
                                info_listBox.Items.Add("- TextBox Upload " & CStr(i) & " percorso errato")
                                successSave = False
                            End If

                        Catch ex As Exception
                            ' Any other exception in this row, for example from Ping or net use,
                            ' is reported together with the path, and the loop goes on to the next
                            ' row.
                            info_listBox.Items.Add("- ATTENZIONE, errore non previsto accedendo a questo percorso: " & dirText & " ,  " & ex.Message)
                            successSave = False

                        Finally
                            ' Close frees the process resources so myProcess can be started again
                            ' for a later row.
                            If flagCreateFolder Then
                                myProcess.Close()
                            End If

                        End Try 'Fine preparazione errori su directory

                    End If
                ElseIf Not (Me.Controls.Item(listNameDirUl(i - 1)).Visible = False And Me.Controls.Item(listtTipoDoc(i - 1)).Visible = False And (Me.Controls.Item(listNameDirUl(i - 1)).text = "" And Me.Controls.Item(listtTipoDoc(i - 1)).text = "")) Then
                    ' This branch runs unless both boxes are hidden and both are empty.
                    ' listNameDirUl grows by one per row, so Count = 1 means row 1, which is asked
                    ' for at least one path; later rows are told to remove the row or fill it in.
                    If Not (listNameDirUl.Count = 1) Then
                        info_listBox.Items.Add("- TextBox Upload " & i & " vuota; rimuoverla  o inserire un percorso corretto e un tipo-doc")
                        successSave = False
                    Else
                        info_listBox.Items.Add("- TextBox Upload " & i & " vuota; inserire almeno un percorso corretto e un tipo-doc")
                        successSave = False
                    End If
                End If


            Next  'Fine next for degli Ul

            ' Download rows are fully checked only when the download flag is checked; otherwise
            ' the Else loop only reports filled local folders.
            If flagDownload.Checked = True Then
                ' Each download row pairs a local folder (dirDocDl) with an FTP subfolder
                ' (dirDocFtpDl) and optional net use credentials.
                For i = 1 To numTextBoxDl
                    listNameDirDl.Add("dirDocDl" & CStr(i))
                    listDirFtpDl.Add("dirDocFtpDl" & CStr(i))
                    listUserNameDl.Add("nomeUtenteDl" & CStr(i))
                    listPasswordDl.Add("pwdDl" & CStr(i))


                    ' Both the local and the FTP folder must be filled and visible for the full
                    ' checks; the filled FTP box also ensures the Substring below has a last
                    ' character to read.
                    If Me.Controls.Item(listNameDirDl(i - 1)).text <> "" And Me.Controls.Item(listDirFtpDl(i - 1)).text <> "" And Me.Controls.Item(listNameDirDl(i - 1)).Visible = True And Me.Controls.Item(listDirFtpDl(i - 1)).Visible = True Then

                        dirText = Me.Controls.Item(listNameDirDl(i - 1)).text

                        If dirText.Contains("/") Or dirText.Contains("<") Or dirText.Contains(">") Or dirText.Contains("|") Or dirText.Contains("?") Or dirText.Contains("*") Then
                            info_listBox.Items.Add("- ATTENZIONE, TextBox Download " & i & " contiene caratteri illegali")
                            successSave = False
                            ' An illegal character here ends only the download loop, and the
                            ' upload messages already listed remain.
                            Exit For
                        End If

                        cartella = Me.Controls.Item(listDirFtpDl(i - 1)).text

                        'preparazzione eccezzioni su directory Dl
                        Try
                            ' The local folder goes through the same length, network, creation and
                            ' drive checks as an upload row.
                            If dirText.Length > 2 Then
                                If dirText.Contains("\\") Then 'mappo condivisioa disco di rete
                                    Dim driveName As Object
                                    driveName = Me.Controls.Item(listNameDirDl(i - 1)).text
                                    Dim infoStart As New ProcessStartInfo
                                    Dim len As Integer, param As String, indL As Integer
                                    Dim driveNamePath As String
                                    len = driveName.Length
                                    If Strings.Right(CStr(driveName), 1) <> "\" Then
                                        driveNamePath = driveName & "\"
                                    Else
                                        driveNamePath = CStr(driveName)
                                        len = len - 1
                                    End If
                                    param = Strings.Right(driveNamePath, len - 1)
                                    indL = param.IndexOf("\")
                                    param = Strings.Left(param, indL)
                                    If My.Computer.Network.Ping(param) Then

                                        'multiple ud ul, nameUser=TextBox vuota: standard network
                                        If Me.Controls.Item(listUserNameDl(i - 1)).text <> "" Then
                                            Dim pwd As Object, userName As Object
                                            userName = Me.Controls.Item(listUserNameDl(i - 1)).text
                                            pwd = Me.Controls.Item(listPasswordDl(i - 1)).text

                                            infoStart.FileName = "net"
                                            infoStart.Arguments = "use ""\\" & Replace(param, """", "") & "\c$"" /USER:""" & Replace(CStr(userName), """", "") & """ """ & Replace(CStr(pwd), """", "") & """"
                                            infoStart.WindowStyle = ProcessWindowStyle.Hidden
                                            infoStart.CreateNoWindow = True
                                            myProcess.StartInfo = infoStart
                                            myProcess.Start()
                                            flagCreateFolderDl = True

                                            myProcess.WaitForExit()
                                        End If

                                    Else
                                        info_listBox.Items.Add("- ATTENZIONE, cartella download di rete offline o inesistente: " & param)
                                        successSave = False
                                        ' An offline host stops the remaining download rows, not
                                        ' the whole method.
                                        Exit For

                                    End If

                                End If 'fine branch rete

                                If Not Directory.Exists(Path.Combine(Environment.CurrentDirectory, dirText)) And (dirText.Contains(":\") Or dirText.Contains("\\")) Then

                                    Try
                                        My.Computer.FileSystem.CreateDirectory(dirText)
                                        info_listBox.Items.Add("- ATTENZIONE, TextBox Download " & i & " Percorso cartella locale non trovato, cartella creata in: ")
                                        info_listBox.Items.Add(dirText)
                                    Catch ex As Exception
                                        If dirText.Length <> 3 Then
                                            info_listBox.Items.Add("- ATTENZIONE, creazione cartella non riuscita: " & dirText & " ,  " & ex.Message)
                                        End If
                                        successSave = False
                                    End Try

                                ElseIf Not (dirText.Contains(":\") Or dirText.Contains("\\")) Then
                                    info_listBox.Items.Add("- TextBox Download " & i & " Percorso inesistente, specificare almeno l'unita' del disco")
                                    successSave = False

                                End If

                            Else
                                info_listBox.Items.Add("- TextBox Download " & CStr(i) & " percorso errato")
                                successSave = False
                            End If
                        Catch ex As Exception
                            info_listBox.Items.Add("- ATTENZIONE, errore non previsto accedendo a questo percorso: " & dirText & " ,  " & ex.Message)
                            successSave = False

                        Finally 'fine preparazione errori su directory
                            If flagCreateFolderDl Then
                                myProcess.Close()
                            End If

                        End Try '/Fine preparazione errori su directory

                        ' Both are cleared so the Finally below closes only a response obtained
                        ' for this row.
                        request = Nothing
                        response = Nothing

                        Dim dirDLcheck As String
                        ' A missing trailing slash is appended to the FTP box's own text, so
                        ' "in/docs" becomes "in/docs/" on the form as well as in the URL.
                        If Me.Controls.Item(listDirFtpDl(i - 1)).text.Substring(Me.Controls.Item(listDirFtpDl(i - 1)).text.Length - 1) <> "/" Then
                            Me.Controls.Item(listDirFtpDl(i - 1)).text = Me.Controls.Item(listDirFtpDl(i - 1)).text & "/"
                        End If
                        dirDLcheck = Me.Controls.Item(listDirFtpDl(i - 1)).text

                        ' The URL is ftpAddress, which already ends in "/", followed by the row's
                        ' folder, for example ftpAddress plus "in/docs/".
                        request = DirectCast(WebRequest.Create(ftpAddress & dirDLcheck), FtpWebRequest)
                        With request
                            .Credentials = New NetworkCredential(ftpUser, ftpPassword)
                            .Method = WebRequestMethods.Ftp.ListDirectory
                            .Proxy = Nothing
                        End With

                        Try
                            ' A failed listing is reported as a wrong download path; the local
                            ' folder results above still stand.
                            response = DirectCast(request.GetResponse(), FtpWebResponse)
                        Catch ex As Exception
                            info_listBox.Items.Add("- Percorso TextBox Download " & i & " NON corretto !! ,  " & ex.Message)
                            successSave = False

                        Finally
                            If response IsNot Nothing Then
                                response.Close()
                                response = Nothing

                            End If
                        End Try

                    Else


                        ' The row is skipped silently only when all four of its controls are
                        ' hidden and empty. Anything else, such as a filled FTP folder with an
                        ' empty local folder, is reported as an incomplete row.
                        If Me.Controls.Item(listNameDirDl(i - 1)).Visible = False And Me.Controls.Item(listDirFtpDl(i - 1)).Visible = False And _
                        Me.Controls.Item(listUserNameDl(i - 1)).Visible = False And Me.Controls.Item(listPasswordDl(i - 1)).Visible = False And _
                        Me.Controls.Item(listNameDirDl(i - 1)).text = "" And Me.Controls.Item(listDirFtpDl(i - 1)).text = "" And _
                        Me.Controls.Item(listUserNameDl(i - 1)).text = "" And Me.Controls.Item(listPasswordDl(i - 1)).text = "" Then

                        Else
                            info_listBox.Items.Add("- TextBox Download " & i & " vuota; rimuoverla  o inserire un percorso corretto")
                            successSave = False

                        End If
                    End If


                Next

            Else
                ' With download disabled, only the local folder box of each row is inspected; the
                ' FTP folder and credential boxes are ignored.
                For i = 1 To numTextBoxDl

                    listNameDirDl.Add("dirDocDl" & CStr(i))
                    listDirFtpDl.Add("dirDocFtpDl" & CStr(i))
                    If Me.Controls.Item(listNameDirDl(i - 1)).text <> "" Then
                        ' Text left in a local download folder is reported, and successSave is set
                        ' to False, until the flag is enabled or the box is emptied.
                        info_listBox.Items.Add("- TextBox Download " & i & " NON vuota; abilitare il Flag Download o cancellare i dati inseriti")
                        successSave = False

                    End If
                Next

            End If

        End If
    End Function

End Class
