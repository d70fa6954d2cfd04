' Loads one company's settings from a PHP configuration file into the form's fields, and reads the
' application version and auto-start mode from a text file in the same folder. The constructor
' runs ReadConfig with an empty item, which fills the company combo with every config_*.php file
' it finds. Choosing a company later runs ReadConfig again for that one file. ReadConfig first
' settles fileConfigPath, then pulls each value through GetSettingItem, which scans the whole file
' for a key = 'value' line. Flags and numbers are normalised before they are shown, and the
' numbered upload and download boxes are reached by name through the form's Controls collection.
Imports System.IO
Imports System.Resources
Imports System.Text.RegularExpressions
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paths are built by appending file names, so the trailing backslash is required.
    ''' </summary>
    ' Under Mono on Linux "C:\..." is a relative path: it is anchored on the working folder, as
    ' MONO_IOMAP already does when it opens a file, so that listing and Exists find the same files.
    Private mainDir As String = IO.Path.Combine(Environment.CurrentDirectory, "C:\fatt_elett\")
    ''' <summary>
    ''' Field initializers run in declaration order, so mainDir is already set here. This text file
    ''' holds the Versione and Avvio automatico lines.
    ''' </summary>
    Private fileConfig As String = mainDir & "info_applicazione.txt"
    ''' <summary>
    ''' ReadConfig fills the upload boxes numbered 1 up to this value, so the form needs controls
    ''' named dirDocUl1, tipoDoc1 and so on up to that number.
    ''' </summary>
    Private numTextBoxUl As Integer = 5
    ''' <summary>
    ''' Upper bound of the numbered download boxes (dirDocDl1, dirDocFtpDl1 and the rest) that
    ''' ReadConfig fills.
    ''' </summary>
    Private numTextBoxDl As Integer = 5
    Private connessioneRiuscita As Boolean = False
    Private successSave As Boolean = True
    Private showIcon As Boolean = False

    ''' <summary>
    ''' Reloads every field from the chosen company's file. The item is the file name without .php,
    ''' as ReadConfig put it into the combo.
    ''' </summary>
    Public Sub ComboBoxAziendeSelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'handle indexchanged event
        ReadConfig(comboBoxAziende.SelectedItem)
    End Sub

    Public Sub New()
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()

        Dim isRead As Boolean
        Dim item As String = ""
        ' An empty item makes ReadConfig list every config_*.php file into the company combo and
        ' load the last one found. The returned flag is not used.
        isRead = ReadConfig(item)
    End Sub

    ''' <summary>
    ''' Returns the quoted value from the last line in File that starts with Identifier followed by
    ''' = or space =. It returns an empty string if the file is missing or no line gives a value.
    ''' Lines must start in the first column, because leading whitespace stops the match. The
    ''' trailing = in the test keeps $pwdul1 from matching a $pwdul10 line.
    ''' </summary>
    Public Function GetSettingItem(ByVal File As String, ByVal Identifier As String) As String
        '   ###############################################################
        '   #                        GetSettingItem                       #
        '   #                                                             #
        '   #              Procedura per estrarre un valore               #
        '   #				da un file di configurazione                   #
        '   #              File = File da leggere                         #
        '   #              Identifier = identificativo            #
        '   ###############################################################
        Dim ret As String = ""
        Dim qStartIndex As Integer
        Dim qEndIndex As Integer
        Dim lenValue As Integer

        If (Not System.IO.File.Exists(File)) Then
            Return ""
        End If

        Dim rSr As System.IO.StreamReader = New System.IO.StreamReader(File)
        While rSr.Peek <> -1
            Dim row As String = rSr.ReadLine
            ' Collapsing runs of two or more whitespace characters to one space lets key    =
            ' match the key = test below. A single tab before = is left as it is and does not
            ' match.
            row = Regex.Replace(row, "\s{2,}", " ") ' i replace make the number of spaces between “Identifier = something” and “Identifier =[space]something” standard

            If (row.StartsWith(Identifier + "=") Or row.StartsWith(Identifier + " =")) Then
                ' Single quotes take precedence. Double quotes are tried only when the line has no
                ' single quote at all, so a line with just one single quote yields nothing.
                qStartIndex = row.IndexOf("'")
                qEndIndex = row.LastIndexOf("'")
                If (qStartIndex = -1) Then
                    qStartIndex = row.IndexOf("""")
                    qEndIndex = row.LastIndexOf("""")
                End If
                If (qStartIndex <> -1 And qEndIndex <> -1 And qStartIndex <> qEndIndex) Then
                    lenValue = qEndIndex - qStartIndex
                    ' Takes the text strictly between the outer quotes and unescapes \\ and \'.
                    ' For $utente = 'ab\'c'; the quotes sit at 10 and 16, so Substring(11, 5)
                    ' gives ab\'c, which the replace turns into ab'c.
                    ret = Regex.Replace(row.Substring(qStartIndex + 1, lenValue - 1), "\\([\\'])", "$1")
                End If
            End If
        End While
        rSr.Close()

        Return ret

    End Function

    ''' <summary>
    ''' Loads the configuration for itemSelected into the form. When itemSelected is empty or
    ''' Nothing, it loads the last config_*.php file listed instead.
    ''' </summary>
    Public Function ReadConfig(ByVal itemSelected As Object) As Boolean
        Dim item As String
        Dim dirInfo As IO.DirectoryInfo
        Dim fInfo As IO.FileInfo()
        Dim isRead As Boolean
        Dim fileName As String
        Dim start = 1

        '   variabili per pescare le info dal file di config di ogni azienda
        Dim nomeAzienda, piva, cofis, env As String
        Dim P_IVA, C_FISCALE, pdvNomeVal, vdvIdVal, vdvNomeVal, vdvDescVal As String
        Dim swNomeVal, swVerVal, swProdVal As String
        Dim unzipVal, backupFileVal As String
        Dim urlVal, utenteVal, passwordVal As String

        '   variabili di configurazione
        Dim documentiFirmati, flagDownloadVal, flaglog, levelLogVal, tipoPackVal, sleepTimeVal, avvioAutomaticoVal As String
        Dim itemSD As String

        '   inizializzo le liste per l'upload e per il download
        Dim dirDocDlList, dirDocFtpDlList As New List(Of Object)
        Dim tipoDocUlList, dirDocUlList As New List(Of Object)
        Dim nomeUtenteUlList, utenteDlList As New List(Of Object)
        Dim pwdUlList, pwdDlList As New List(Of Object)

        item = CType(itemSelected, String)

        dirInfo = New IO.DirectoryInfo(mainDir)
        fInfo = dirInfo.GetFiles()


        isRead = False

        ' These combos are cleared on each call so that the fixed choices added below are not
        ' duplicated when a company is chosen again. The company combo itself is not cleared.
        levelLogConfig.Items.Clear()
        tipoPack.Items.Clear()
        avvioAutomatico.Items.Clear()

        ' Each line containing Versione sets the release to everything after its first 10
        ' characters, so Versione: 2.3 gives 2.3. The last such line wins.
        For Each foundFile As String In System.IO.File.ReadLines(fileConfig)
            fileName = foundFile
            If (fileName.Contains("Versione")) Then
                Dim len_rel As Integer = fileName.Length
                Me.release = Microsoft.VisualBasic.Right(fileName, len_rel - 10)
            End If
        Next

        Me.Text = "config_fe_pdv Rel: " + release

        ' Nothing compares equal to "" in Visual Basic, so both an empty and a missing selection
        ' take the listing branch.
        If (item <> "" And Not item Is Nothing) Then
            ' devo selezionore il file di configurazione con cui lavorare
            For Each foundFile As System.IO.FileInfo In fInfo
                fileName = foundFile.Name
                ' Only the exact name item + .php is taken. Left(..., lenFile - 4) strips the four
                ' characters of .php for the combo text.
                If (fileName = item + ".php" And fileName.Contains(".php")) Then
                    fileConfigPath = mainDir + fileName
                    Dim lenFile As Integer = Len(fileName)
                    fileConfigPath = mainDir + fileName
                    Me.comboBoxAziende.Text = (Microsoft.VisualBasic.Left(fileName, lenFile - 4))
                End If
            Next
        Else
            For Each foundFile As System.IO.FileInfo In fInfo
                fileName = foundFile.Name
                ' Every file whose name contains config_ and .php is added to the combo.
                ' fileConfigPath and the combo text end at the last match in GetFiles order, and
                ' keep their previous values if nothing matches.
                If (fileName.Contains("config_") And fileName.Contains(".php")) Then
                    fileConfigPath = mainDir + fileName
                    Dim lenFile As Integer = Len(fileName)
                    comboBoxAziende.Items.Add(Microsoft.VisualBasic.Left(fileName, lenFile - 4))
                    comboBoxAziende.Text = (Microsoft.VisualBasic.Left(fileName, lenFile - 4))
                End If
            Next
        End If

        '   lettura della configurazione
        urlVal = GetSettingItem(fileConfigPath, "$url")
        utenteVal = GetSettingItem(fileConfigPath, "$utente")
        passwordVal = GetSettingItem(fileConfigPath, "$password")
        pdvNomeVal = GetSettingItem(fileConfigPath, "$pdvprodnome")
        C_FISCALE = GetSettingItem(fileConfigPath, "$pdvprodcofis")
        P_IVA = GetSettingItem(fileConfigPath, "$pdvprodpiva")
        vdvIdVal = GetSettingItem(fileConfigPath, "$vdvid")
        vdvNomeVal = GetSettingItem(fileConfigPath, "$vdvnome")
        vdvDescVal = GetSettingItem(fileConfigPath, "$vdvdesc")
        nomeAzienda = GetSettingItem(fileConfigPath, "$aznome")
        cofis = GetSettingItem(fileConfigPath, "$azcofis")
        piva = GetSettingItem(fileConfigPath, "$azpiva")
        env = GetSettingItem(fileConfigPath, "$azenv")
        swNomeVal = GetSettingItem(fileConfigPath, "$swnome")
        swVerVal = GetSettingItem(fileConfigPath, "$swver")
        swProdVal = GetSettingItem(fileConfigPath, "$swprod")
        sleepTimeVal = GetSettingItem(fileConfigPath, "$sleeptime")
        unzipVal = GetSettingItem(fileConfigPath, "$unzip")
        backupFileVal = GetSettingItem(fileConfigPath, "$backupfile")

        documentiFirmati = ""
        flagDownloadVal = ""
        flaglog = ""
        levelLogVal = ""
        tipoPackVal = ""
        itemSD = ""

        ' FLAG DOCUMENTI FIRMATI
        If (GetSettingItem(fileConfigPath, "$docfirmati") = "S") Then
            documentiFirmati = True
        Else
            documentiFirmati = False
        End If

        ' FLAG DOWNLOAD
        If (GetSettingItem(fileConfigPath, "$flagdownload") = "S") Then
            flagDownloadVal = True
        Else
            flagDownloadVal = False
        End If

        ' FLAG LOG
        If (GetSettingItem(fileConfigPath, "$flaglog") = "S") Then
            flaglog = True
        Else
            flaglog = False
        End If

        tipoPack.Items.Add("int")
        tipoPack.Items.Add("sdi")

        ' TIPO PACKAGE
        tipoPackVal = GetSettingItem(fileConfigPath, "$tipopack")
        If (tipoPackVal = "") Then
            tipoPackVal = "sdi"
        End If

        levelLogConfig.Items.Add(1)
        levelLogConfig.Items.Add(9)

        ' LEVEL LOG
        levelLogVal = GetSettingItem(fileConfigPath, "$levellogconfig")
        ' A missing level defaults to 1, the first of the two levels offered.
        If (levelLogVal = "") Then
            levelLogVal = 1
        End If

        ' SLEEP TIME IN MILLISECONDS
        If ((sleepTimeVal = "") Or (Not IsNumeric(sleepTimeVal))) Then
            sleepTimeVal = (60 * 2)
        Else
            If (sleepTimeVal < 60 * 1000 * 30) Then
                sleepTimeVal = 60 * 2
            Else
                sleepTimeVal = (sleepTimeVal / (60 * 1000))
            End If
        End If

        ' UNZIP
        If (GetSettingItem(fileConfigPath, "$unzip") = "S") Then
            unzipVal = True
        Else
            unzipVal = False
        End If

        ' BACKUP FILE
        If (GetSettingItem(fileConfigPath, "$backupfile") = "S") Then
            backupFileVal = True
        Else
            backupFileVal = False
        End If

        avvioAutomaticoVal = ""
        ' The first exact Avvio automatico line decides. true offers only DEFAULT and enables the
        ' sleep time box, false offers only NO and disables it, and the combo is locked either
        ' way. If neither line occurs, the variable ends up holding the file's last line and the
        ' combo gets no items.
        For Each foundFile As String In System.IO.File.ReadLines(fileConfig)
            avvioAutomaticoVal = foundFile
            If (avvioAutomaticoVal = "Avvio automatico: true") Then
                avvioAutomaticoVal = "DEFAULT"
                avvioAutomatico.Items.Add("DEFAULT")
                avvioAutomatico.Enabled = False
                sleepTime.Enabled = True
                Exit For
            ElseIf (avvioAutomaticoVal = "Avvio automatico: false") Then
                avvioAutomaticoVal = "NO"
                avvioAutomatico.Items.Add("NO")
                avvioAutomatico.Enabled = False
                sleepTime.Enabled = False
                Exit For
            End If
        Next


        '   estraggo le info per l'upload. Notare che partiamo
        '   a considerare ul1, .... , ul9
        For i As Integer = start To numTextBoxUl Step 1
            dirDocUlList.Add("dirDocUl" & i)
            tipoDocUlList.Add("tipoDoc" & i)
            nomeUtenteUlList.Add("nomeUtenteUl" & i)
            pwdUlList.Add("pwdUl" & i)
            Try
                Me.Controls.Item(dirDocUlList(i - 1)).text = GetSettingItem(fileConfigPath, "$dirdocul" & i)
                Me.Controls.Item(tipoDocUlList(i - 1)).text = GetSettingItem(fileConfigPath, "$tipodoc" & i)
                Me.Controls.Item(nomeUtenteUlList(i - 1)).text = GetSettingItem(fileConfigPath, "$nomeutenteul" & i)
                Me.Controls.Item(pwdUlList(i - 1)).text = GetSettingItem(fileConfigPath, "$pwdul" & i)
            Catch
            End Try

        Next

        '   estraggo le info per il download. notare che partiamo a considerare download1 e non download0
        For i As Integer = start To numTextBoxDl Step 1
            dirDocDlList.Add("dirDocDl" & i)
            dirDocFtpDlList.Add("dirDocFtpDl" & i)
            utenteDlList.Add("nomeUtenteDl" & i)
            pwdDlList.Add("pwdDl" & i)
            Try
                Me.Controls.Item(dirDocDlList(i - 1)).text = GetSettingItem(fileConfigPath, "$dirdocdl" & i)
                Me.Controls.Item(dirDocFtpDlList(i - 1)).text = GetSettingItem(fileConfigPath, "$dirdocftpdl" & i)
                Me.Controls.Item(utenteDlList(i - 1)).text = GetSettingItem(fileConfigPath, "$nomeutentedl" & i)
                Me.Controls.Item(pwdDlList(i - 1)).text = GetSettingItem(fileConfigPath, "$pwddl" & i)
            Catch
            End Try

        Next


        ' The first two FTP download folders are always replaced by fixed paths after the file
        ' values are loaded. This runs outside the Try, so dirDocFtpDl1 and dirDocFtpDl2 must
        ' exist on the form.
        Me.Controls.Item(dirDocFtpDlList(0)).text = "receive/fe/pdv_result/"
        Me.Controls.Item(dirDocFtpDlList(1)).text = "receive/fe/sdi_result/"

        Me.checkTextBox()

        '   INSERIMENTO DEI VALORI NEI CAMPI DEL FORM
        Me.url.Text = urlVal
        Me.utente.Text = utenteVal
        Me.password.Text = passwordVal
        Me.pdvNome.Text = pdvNomeVal
        Me.pdvCofis.Text = C_FISCALE
        Me.pdvPiva.Text = P_IVA
        Me.vdvId.Text = vdvIdVal
        Me.vdvNome.Text = vdvNomeVal
        Me.vdvDesc.Text = vdvDescVal
        Me.azNome.Text = nomeAzienda
        Me.azCofis.Text = cofis
        Me.azPiva.Text = piva
        Me.azEnv.Text = env
        Me.swNome.Text = swNomeVal
        Me.swVer.Text = swVerVal
        Me.swProd.Text = swProdVal
        ' The String flags convert back to Boolean here. The level, package type and sleep time
        ' values are shown as plain text.
        Me.docFirmati.Checked = documentiFirmati
        Me.flagDownload.Checked = flagDownloadVal
        Me.levelLogConfig.Text = levelLogVal
        Me.tipoPack.Text = tipoPackVal
        Me.sleepTime.Text = sleepTimeVal
        Me.avvioAutomatico.Text = avvioAutomaticoVal
        Me.unzip.Checked = unzipVal
        Me.backupFile.Checked = backupFileVal

        ' Always False, since nothing in the method sets isRead to True.
        Return isRead

    End Function

End Class
