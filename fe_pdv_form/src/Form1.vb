' Watches log files for lines containing ERRORE and lists them in a window. The window runs either
' as a launcher with start, refresh and close buttons or as an automatic background monitor,
' chosen by info_applicazione.txt. Main only builds the form, and the constructor runs an endless
' loop: for each file whose name contains config_ and .php it reads settings, lists the logs in
' dirLog and calls infiniteSearchError. That method skips lines already seen using a per-user
' marker file per log, saves new line counts and puts new errors at the top of listBox1. Button
' handlers set start, chiudiTutto or hideForm and close the modal dialog so the loop resumes.
Imports System.IO
Imports System.Text.RegularExpressions
Partial Public Class Form1
    
    ''' <summary>
    ''' The whole program runs inside this constructor: it does not return while the loop runs, and
    ''' each time the form appears it is a ShowDialog call made from here.
    ''' </summary>
    Public Sub New()
        
        Me.CenterToScreen()
        InitializeComponent()
        
        Try
            Dim line As String
            ' The "false" branch does not exit the loop, so a later matching line can still switch
            ' modes, while the first "true" line stops reading; with no matching line avvioAuto
            ' keeps "False" and the designer defaults stand.
            For Each line In File.ReadLines(fileConfig)
                If line = "Avvio automatico: true" Then
                    avvioAuto = True
                    'Custom fe_pdv_form.Form1
                    button1.Visible = True
                    buttonStart.Visible = False
                    buttonCloseApp.Visible = False
                    buttoRefresh.Visible = False
                    labelRefresh.Visible = False
                    checkBoxHideForm.Visible = True
                    Exit For
                ElseIf line = "Avvio automatico: false" Then
                    avvioAuto = False
                    'Custom fe_pdv_form.Form1
                    buttonStart.Visible = True
                    buttonCloseApp.Visible = True
                    buttoRefresh.Visible = True
                    'Dafault fe_pdv_form.Form1
                    button1.Visible = False
                    labelRefresh.Visible = True
                    checkBoxHideForm.Visible = False
                End If
            Next
            
            ' In automatic mode, once the user has disabled notifications the app ends here
            ' without scanning.
            Dim var_show_form = getShowForm()
            If Not var_show_form And avvioAuto Then
                Me.Close()
                Return
            End If
            
            ' A pass scans only while start is True; in automatic mode start stays True, so passes
            ' repeat with the 20-second pause inside infiniteSearchError between them.
            Do While 1 <> 0 'forever do loop
                For Each fileLine In fileArr
                    file_config_azienda = fileLine.Name
                    ' fileArr is listed once when the fields are set up, so config files added
                    ' later are not seen until restart.
                    If file_config_azienda.Contains("config_") And file_config_azienda.Contains(".php") And start Then
                        Me.fileConfigPath = Me.mainDir & file_config_azienda
                        ' Val turns an empty or missing setting into 0.
                        numTextBoxDl = Val(GetSettingItem(Me.fileConfigPath, "$numtextboxdl"))
                        numTextBoxUl = Val(GetSettingItem(Me.fileConfigPath, "$numtextboxul"))
                        ' getPathLog must run first because it fills varListLog and lastLineRead,
                        ' which infiniteSearchError reads by index and then clears.
                        getPathLog()
                        infiniteSearchError()
                        
                        'Condizioni per far visualizzare il form
                        'Nel caso in cui l'avvio automatico sia false, Allora comportamento di default
                        'Nel caso in cui start sia true ma non ho errori , la form non deve essere visualizzata
                        'Nel caso in cui chiudiTutto sia true la form non va visualizzata, ma chiudo totalmente l'app
                    End If
                Next
                ' In manual mode the dialog opens once per scan: start is reset here and set again
                ' by the Start or Refresh buttons, whose Close ends ShowDialog and lets the loop
                ' scan again.
                If Not CBool(avvioAuto) And start Then
                    start = False
                    labelRefresh.Text = infoResult
                    Me.CenterToScreen()
                    Me.ShowDialog()
                    
                    If chiudiTutto Then Me.Close() : Return
                End If
            Loop
            
        Catch ex As Exception
            MsgBox("Errore fatale nell'esecuzione del programma fe_pdv_form: " & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
        End Try
        
    End Sub
    
    <STAThread()>
    Public Shared Sub Main()
        ' No Application.Run follows; the constructor's loop keeps the process alive.
        Dim mainForm As New Form1()
    End Sub
    
    ''' <summary>
    ''' Held as a String and converted to Boolean wherever it is tested; assigning True or False
    ''' stores "True" or "False".
    ''' </summary>
    Dim avvioAuto As String = "False"
    Dim start As Boolean = True
    Dim chiudiTutto As Boolean = False
    Dim infoResult As String = ""
    Dim hideForm As Boolean = False
    
    
    'Cartella dove sono elencati i vari file log
    ' Under Mono on Linux "C:\..." is a relative path: it is anchored on the working folder, as
    ' MONO_IOMAP already does when it opens a file, so that listing and Exists find the same files.
    Dim mainDirFolder As String = IO.Path.Combine(Environment.CurrentDirectory, "C:\fatt_elett\")
    ''' <summary>
    ''' On Windows Path.Combine keeps the rooted second argument, so mainDirFolder is C:\fatt_elett\
    ''' itself; the paths below are built by concatenation and rely on its trailing separator.
    ''' </summary>
    Dim configDir As New DirectoryInfo(mainDirFolder)
    Dim fileArr As FileInfo() = configDir.GetFiles()
    Dim fileLine As FileInfo
    Dim file_config_azienda As String
    Dim mainDir As String = mainDirFolder
    Dim fileConfig As String = mainDir + "info_applicazione.txt"
    Dim logDir As String = mainDir & "dirLog\"
    Dim configLogDir As String = logDir & "configLog\"
    Dim fileConfigPath
    Dim numTextBoxDl As Integer
    Dim numTextBoxUl As Integer
    
    'Lista contenente tutti gli elementi letti all'interno dei file
    Dim varListDirDocUl As New List(Of Object)
    Dim varListTipoDoc As New List(Of Object)
    ''' <summary>
    ''' varListLog and lastLineRead are parallel: entry n of lastLineRead is how many lines of log n
    ''' were already read.
    ''' </summary>
    Dim varListLog As New List(Of Object)
    ''' <summary>
    ''' Error lines of the current pass with a header per file, cleared once they reach listBox1.
    ''' </summary>
    Dim allErrorLog As New List(Of Object)
    ''' <summary>
    ''' Holds, in varListLog order, each log's new line count for writeInfoInLogFile.
    ''' </summary>
    Dim pathErrorLogFile As New List(Of Object)
    Dim lastLineRead As New List(Of Object)
    Dim numberAllLines As Integer = 0
    
    Public Function infiniteSearchError()
        Dim errorInLogFile As Boolean
        Dim i As Integer
        Dim lastError As String
        Dim varLogName As String
        Dim valueLineFile As Integer
        Dim allLineFile As Integer = 0
        valueLineFile = 0
        Dim condNumErr As Integer = 0
        errorInLogFile = False
        Dim lineFile As String
        Dim firstError As Boolean
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim upperLine
        Try
            If Not IO.Directory.CreateDirectory(configLogDir).Exists Then IO.Directory.CreateDirectory(configLogDir)
            valueLineFile = 0
            lastError = ""
            For Each varLogName In varListLog
                ' Loads this log's saved count over the 0 set by getPathLog.
                readLastLinesFile(varLogName, valueLineFile)
                allLineFile = File.ReadAllLines(varLogName).Length
                ' FileShare.ReadWrite lets the log be opened while another process still has it
                ' open for writing.
                fs = New FileStream(varLogName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                sr = New StreamReader(fs)
                firstError = True
                ' The count taken above fixes how many lines are read; lines appended later are
                ' left for the next pass.
                For i = 1 To allLineFile
                    lineFile = sr.ReadLine()
                    ' The saved count is the text of a marker file line and is compared with i as
                    ' a number.
                    If Not lineFile Is Nothing And i > lastLineRead(valueLineFile) Then
                        upperLine = lineFile.ToUpper()
                        If upperLine.Contains("ERRORE") Then
                            If firstError Then
                                allErrorLog.Add("")
                                allErrorLog.Add("### File log:" & varLogName & " ###")
                                allErrorLog.Add("")
                                firstError = False
                            End If
                            allErrorLog.Add(lineFile)
                            ' lastError ends as the last new error line of the last log that had
                            ' one; the label is blank when none is new.
                            lastError = lineFile
                            condNumErr = condNumErr + 1
                        End If
                    End If
                Next
                ' valueLineFile keeps this index aligned with the order writeInfoInLogFile walks
                ' varListLog.
                lastLineRead(valueLineFile) = allLineFile
                If condNumErr > 0 Then errorInLogFile = True
                pathErrorLogFile.Add(lastLineRead(valueLineFile))
                condNumErr = 0
                valueLineFile = valueLineFile + 1
                sr.Close()
                fs.Close()
            Next
            
            errorLabel.Text = lastError
            ' Markers are saved only when some log had a new error line; otherwise the next pass
            ' reads the old markers and scans the same lines again.
            If errorInLogFile Then
                writeInfoInLogFile()
                writeErrorLog()
            End If
            errorInLogFile = False
            pathErrorLogFile.Clear()
            If avvioAuto Then System.Threading.Thread.Sleep(20000) 'sleep per 20 sek
        Catch ex As Exception
            MsgBox("ERRORE FATALE NELLA LETTURA DEI FILE LOG, QUESTO PROCESSO VERRA' CHIUSO. " & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
            ' The next pass starts from empty lists, as after a pass without errors.
            pathErrorLogFile.Clear()
            allErrorLog.Clear()
            varListLog.Clear()
            lastLineRead.Clear()
            Me.Close()
            Exit Function
        End Try
        ' Clearing lets getPathLog rebuild both lists from the current folder contents on the next
        ' pass.
        varListLog.Clear()
        lastLineRead.Clear()
        Return Nothing
    End Function
    
    ''' <summary>
    ''' The marker name drops the last four characters of the log name and adds "-", the user name
    ''' and ".txt", e.g. vendite.log gives vendite-user.txt in configLogDir; a name under four
    ''' characters makes Strings.Left throw, caught by infiniteSearchError.
    ''' </summary>
    Public Function readLastLinesFile(logFileName, numCiclo)
        Dim figure As Integer
        figure = Len(Path.GetFileName(logFileName))
        Dim keepFileName As String = Strings.Left(Path.GetFileName(logFileName), figure - 4)
        logFileName = configLogDir & keepFileName
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(configLogDir)
            If Path.GetFullPath(foundFile) = Path.GetFullPath(logFileName & "-" & System.Environment.UserName & ".txt") And foundFile <> "" Then
                Dim fs As New FileStream(foundFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Dim sr As New StreamReader(fs)
                ' Only the first line is read; it holds the count written by writeInfoInLogFile.
                lastLineRead(numCiclo) = sr.ReadLine()
                fs.Close()
                sr.Close()
                Exit Function
            End If
        Next
        ' With no marker the whole log counts as unread.
        lastLineRead(numCiclo) = 0
        Return Nothing
    End Function
    
    ''' <summary>
    ''' Walks varListLog in the order pathErrorLogFile was filled, so entry n goes to log n's
    ''' marker.
    ''' </summary>
    Public Function writeInfoInLogFile()
        Try
            Dim figure As Integer
            Dim nameFile As String
            Dim condNumber As Integer = 0
            Dim sw As StreamWriter
            For Each foundFile As String In varListLog
                figure = Len(Path.GetFileName(foundFile))
                nameFile = Strings.Left(Path.GetFileName(foundFile), figure - 4)
                foundFile = configLogDir & nameFile & "-" & System.Environment.UserName & ".txt"
                
                If Not IO.File.Exists(foundFile) Then
                    Dim fs As FileStream = File.Create(foundFile)
                    fs.Close()
                End If
                
                ' Opening without append replaces the marker, leaving the new count as its only
                ' line.
                sw = New StreamWriter(foundFile)
                sw.WriteLine(pathErrorLogFile(condNumber))
                sw.Close()
                condNumber = condNumber + 1
            Next
        Catch
            MsgBox("ERRORE NELLA MODIFICA DEL FILE CONFIG DI LOG. ", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
        End Try
        Return Nothing
    End Function
    
    ''' <summary>
    ''' New errors go above the lines already in listBox1, so the latest pass reads first.
    ''' </summary>
    Public Function writeErrorLog()
        Dim itemList As New List(Of Object)
        Try
            'Rimuovo i valori precedentemente inseriti
            For Each stringLine As String In listBox1.Items
                itemList.Add(stringLine)
            Next
            
            listBox1.Items.Clear()
            
            'Inserisco solo gli ultimi 
            For Each newError As String In allErrorLog
                listBox1.Items.Add(newError)
            Next
            
            For Each stringLine As String In itemList
                listBox1.Items.Add(stringLine)
            Next
            
            ' In automatic mode this modal dialog pauses scanning until closed; hideForm
            ' suppresses it for the rest of the run.
            If avvioAuto And Not hideForm Then
                Me.CenterToScreen()
                Me.ShowDialog()
            End If
            allErrorLog.Clear()
        Catch
            listBox1.Items.Add("Errore fatale nella scruttura e visualizzazione dei log" & DateTime.Now)
        End Try
        Return Nothing
    End Function
    
    ''' <summary>
    ''' Example: $numtextboxdl = '5'; has quotes at 16 and 18, so Length is 2 and Substring(17, 1)
    ''' returns "5"; later matching lines overwrite earlier ones, and a missing file or identifier
    ''' gives "".
    ''' </summary>
    Public Function GetSettingItem(File As String, Identifier As String) As String
        Dim returnString As String = ""
        If Not IO.File.Exists(File) Then Return ""
        Dim SR As New StreamReader(File)
        Do While SR.Peek() <> -1
            ' Runs of whitespace collapse to one space, so "$x   =" still matches the " =" form.
            Dim Value As String = Regex.Replace(SR.ReadLine(), "\s{2,}", " ")
            If (Value.StartsWith(Identifier & "=")) Or (Value.StartsWith(Identifier & " =")) Then
                Dim StartP As Object = Value.IndexOf("'")
                Dim LastP As Object = Value.LastIndexOf("'")
                ' Double quotes are used only when the line has no single quote.
                If StartP = -1 Then
                    StartP = Value.IndexOf("""")
                    LastP = Value.LastIndexOf("""")
                End If
                ' A lone quote gives StartP equal to LastP and no value.
                If (StartP <> -1) And (LastP <> -1) And (StartP <> LastP) Then
                    Dim Length As Object = LastP - StartP
                    ' Escaped \\ and \' become the plain character.
                    returnString = Regex.Replace(Value.Substring(StartP + 1, Length - 1), "\\([\\'])", "$1")
                End If
            End If
        Loop
        SR.Close()
        Return returnString
    End Function
    
    Public Function getPathLog()
        If Not IO.Directory.Exists(logDir) Then
            IO.Directory.CreateDirectory(logDir)
        End If
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(logDir)
            varListLog.Add(foundFile)
            ' Each file starts at count 0; readLastLinesFile replaces it with the saved one.
            lastLineRead.Add(0)
        Next
        Return Nothing
    End Function
    
    Sub Button1Click(sender As Object, e As EventArgs)
        ' Closing ends the current ShowDialog and the constructor loop carries on.
        Me.Close()
    End Sub
    
    Sub ButtonStartClick(sender As Object, e As EventArgs)
        labelRefresh.Text = ""
        ' start = True makes the next loop pass rescan and reopen the dialog showing infoResult.
        Process.Start(mainDir + "fe_pdv.exe")
        start = True
        infoResult = "Esecuzione applicazione riuscita"
        Me.Close() 'Chiudo form per riaprirla alla prossima iterazione
    End Sub
    
    Sub ButtoRefreshClick(sender As Object, e As EventArgs)
        labelRefresh.Text = ""
        start = True
        infoResult = "Aggiornamento dettaglio errori riuscito"
        Me.Close() 'Chiudo form per riaprirla alla prossima iterazione
    End Sub
    
    Sub ButtonCloseAppClick(sender As Object, e As EventArgs)
        ' The constructor reads this after ShowDialog returns and ends the program.
        chiudiTutto = True
        Me.Close()
    End Sub
    
    'Chiedo all'utente se effettivamente vuole disabilitare questa pop-up
    Sub CheckBoxHideFormCheckedChanged(sender As Object, e As EventArgs)
        ' Unchecking does nothing, so setting Checked back to False on No re-enters this handler
        ' harmlessly.
        If checkBoxHideForm.Checked Then
            Dim answer As DialogResult
            answer = MessageBox.Show("Confermi di disabilitare le notifiche in futuro?", "Messaggio di fe_pdv_form", MessageBoxButtons.YesNo)
            If answer = DialogResult.Yes Then
                hideForm = True
                Dim outputFile As StreamWriter
                Dim config_file As String = configLogDir & "file_config_form_" & System.Environment.UserName & ".txt"
                If IO.File.Exists(config_file) Then
                    Dim trimFile As New List(Of String)(IO.File.ReadAllLines(config_file))
                    trimFile.RemoveAt(0)
                End If
                ' Appends "false" to the per-user file, which getShowForm finds at the next start.
                outputFile = New StreamWriter(config_file, True)
                outputFile.WriteLine("false")
                outputFile.Close()
                Me.Close() ' Faccio la chiusura della form
            Else
                checkBoxHideForm.Checked = False
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' Returns False as soon as any line is exactly "false"; a missing file or no such line gives
    ''' True.
    ''' </summary>
    Public Function getShowForm()
        If IO.File.Exists(configLogDir & "file_config_form_" & System.Environment.UserName & ".txt") Then
            Using fileReader As StreamReader = File.OpenText(configLogDir & "file_config_form_" & System.Environment.UserName & ".txt")
                Do While fileReader.Peek() >= 0
                    Dim outputVar As String
                    outputVar = fileReader.ReadLine
                    If outputVar = "false" Then
                        Return False
                    End If
                Loop
            End Using
            Return True
        Else
            Return True
        End If
    End Function
    
End Class
