Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Threading

''' <summary>
''' Moves documents between local or shared folders and an FTP server in one pass of SubMotore.
''' Files from each configured upload folder are renamed and copied into a staging folder. They are
''' indexed by an XML manifest with SHA-256 hashes, zipped into packages once their total passes
''' 9000000 bytes, and uploaded. Files listed in each configured remote folder are then downloaded,
''' optionally unzipped, and deleted remotely. Every setting is re-read from the key file through
''' GetSettingItem. Several methods read the field i as the current upload slot, so they depend on
''' SubMotore's upload loop having set it.
''' </summary>
Public Class Motore

    Public myThread As System.Threading.Thread
    ''' <summary>
    ''' Windows API imports used by hideConsole to find the console window and hide it.
    ''' </summary>
    Private Declare Auto Function ShowWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    Private Declare Auto Function GetConsoleWindow Lib "kernel32.dll" () As IntPtr
    Private Const SW_HIDE As Integer = &H0
    Private Const SW_SHOW As Integer = -1

    ''' <summary>
    ''' fileConfigPath is the key file that every GetSettingItem call reads; generalDirFolder is the
    ''' base folder under which dirLog holds all log files.
    ''' </summary>
    Dim fileConfigPath, generalDirFolder As String

    Dim dirLog As String = "dirLog\"

    ''' <summary>
    ''' Parallel per-slot lists that checkAllPath fills together for each accepted upload folder.
    ''' Index n of mainDirPath, elabDirPathUpload, rejectDirPath and xmlDirPath all belong to the
    ''' same folder as varListDirDocUl(n). Each entry ends with a backslash, so file names can be
    ''' appended directly.
    ''' </summary>
    Dim mainDirPath As New List(Of Object)
    Dim logDirPathUpload As New List(Of Object)
    Dim logDirPathDownload As New List(Of Object)
    Dim xmlDirPath As New List(Of Object)
    Dim elabDirPathUpload As New List(Of Object)
    Dim elabDirPathDownload As New List(Of Object)
    Dim rejectDirPath As New List(Of Object)

    Dim xmlDirName As String = "xmlDir"
    Dim elabDirName As String = "elabDir"
    Dim rejectDirName As String = "rejectDir"

    ''' <summary>
    ''' elabFiles collects the bare name of every file that CreateXml writes into a manifest.
    ''' createdZip holds the package names waiting for SendZipFtp, which sends them from the current
    ''' slot's upload folder and then empties the list.
    ''' </summary>
    Dim elabFiles As New ArrayList
    Dim createdZip As New ArrayList

    Dim localDirFileToUpl As Object = ""

    ''' <summary>
    ''' varListDirDocUl, varListTipoDoc, varListConfigTipoDoc, varListdirDocDl and
    ''' varListDirDocFtpDl are built by getPathsUl and getPathsDl, with accepted slots at
    ''' consecutive indexes from 0. varListConfigTipoDoc keeps the key name of a slot's
    ''' document-type setting, such as "tipoDoc2", while varListTipoDoc keeps its value.
    ''' </summary>
    Dim varListdirDocDl As New List(Of Object)
    Dim varListDirDocUl As New List(Of Object)
    Dim varListNomeUtenteUl As New List(Of Object)
    Dim varListPwdUl As New List(Of Object)
    Dim varListNomeUtenteDl As New List(Of Object)
    Dim varListPwdDl As New List(Of Object)
    Dim varListDirDocFtpDl As New List(Of Object)
    Dim varListTipoDoc As New List(Of Object)
    Dim varListConfigTipoDoc As New List(Of Object)

    ''' <summary>
    ''' How many numbered slots ($numtextboxdl, $numtextboxul) getPathsDl and getPathsUl scan in the
    ''' key file.
    ''' </summary>
    Dim numTextBoxDl As Integer
    Dim numTextBoxUl As Integer

    ''' <summary>
    ''' In-memory log buffers; nothing reaches disk until createLogFileUpload, createLogFileDownload
    ''' or createLogFileConfig writes them. arrLogFatalErrUpload is written and cleared by whichever
    ''' of the upload or config writers runs first. arrLogGeneral holds the settings summary that
    ''' heads each log while primoAvvio is True.
    ''' </summary>
    Dim arrLogErrUpload As New ArrayList
    Dim arrLogFatalErrUpload As New ArrayList
    Dim arrLogFatalErrDownload As New ArrayList
    Dim arrLogUploadInfo As New ArrayList
    Dim arrLogGeneral As New ArrayList

    Dim arrLogErrDownload As New ArrayList
    Dim arrLogDownloadInfo As New ArrayList

    Dim arrLogErrConfig As New ArrayList

    ''' <summary>
    ''' Byte limits. A single file over maxSizeFile goes to the reject folder, and a package is
    ''' closed as soon as the running filesSize passes maxSizeZip. The file that crosses the limit
    ''' is already in the staging folder, so it ends up in that package. For example, three files of
    ''' 3500000 bytes reach 10500000 and make one package.
    ''' </summary>
    Dim maxSizeZip As Long = 9000000
    Dim maxSizeFile As Long = 4000000
    ''' <summary>
    ''' Running total of bytes copied into the staging folder; set back to zero after a package is
    ''' closed on the size limit.
    ''' </summary>
    Dim filesSize As Long
    ''' <summary>
    ''' Set to "S" here; the per-slot log writes in SubMotore and DownloadZip run only when it is
    ''' "S".
    ''' </summary>
    Dim flagLog As String = "S"
    ''' <summary>
    ''' From $levellogconfig. debugInfoLog keeps a message only when this value is at least the
    ''' message's level, so 1 records the level-1 milestones and 9 also records per-file detail.
    ''' </summary>
    Dim levelLogConfig As Integer

    Dim sizeFile As Double = 0
    Dim numCicliCompleti As Integer = 0
    ''' <summary>
    ''' sleepCheckSizeFile and sleepInfiniteLoop ($sleeptime) are milliseconds that this class only
    ''' prints, as seconds, in the settings summary. sleepDownloadFile is the pause in milliseconds
    ''' between entries of a remote listing.
    ''' </summary>
    Dim sleepCheckSizeFile As Integer = 100
    Dim sleepInfiniteLoop As Integer
    Dim sleepDownloadFile As Integer = 10

    ''' <summary>
    ''' Class-wide current upload slot, 1-based. SubMotore's loops assign it, and CreateXml,
    ''' CreateZip, moveDirReject, SendZipFtp, MoveElabFiles and createLogFileUpload index their
    ''' lists with i - 1. EmptyElabFolder, getPathsUl, getPathsDl and DownloadZip declare their own
    ''' local i, so calling them does not move this one.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Public stop flag that SubMotore checks after each path-collection step. When it is True, the
    ''' pass logs an error, shows a message box and returns before any upload.
    ''' </summary>
    Public forceStop As Boolean = False

    ''' <summary>
    ''' Each log writer resets these to True so that the "Errori:" and "Info generali:" headers are
    ''' written once per call, just before the first line of their section.
    ''' </summary>
    Dim primoCicloInfo As Boolean = True
    Dim primoCicloError As Boolean = True
    Dim logFileUl As System.IO.StreamWriter
    Dim logFileDl As System.IO.StreamWriter
    Dim logFileConf As System.IO.StreamWriter
    Dim nameLogFileUpload As String

    ''' <summary>
    ''' docFirmati is turned into "true" or "false" in SubMotore and written verbatim into each
    ''' manifest's Signed element. tipoPackConfig set to "sdi" selects the package name prefix in
    ''' CreateZip.
    ''' </summary>
    Dim docFirmati As String
    Dim flagDownload As String
    Dim tipoPackConfig As String
    Dim tipoPack As String
    Dim avvioAuto As String
    Dim primoAvvio As Boolean

    ''' <summary>
    ''' Counters shown in the console summary. Nothing in the class resets them, so they add up over
    ''' every SubMotore call on the same instance.
    ''' </summary>
    Dim successSend As Integer = 0
    Dim successDownload As Integer = 0

    ''' <summary>
    ''' Set to "S" to extract downloaded zips (unzip) and to keep a copy of each built package in an
    ''' "old" folder (backupFile).
    ''' </summary>
    Dim unzip As String = ""
    Dim backupFile As String = ""

    ''' <summary>
    ''' One Process instance, reused for every "net use" call in connectToSharedFolder and closed by
    ''' closeConnSharedFolder.
    ''' </summary>
    Dim proc As Process = New Process()
    Dim closeConnection As Boolean = False
    '====================================================================================================================================================
    '============================================================================MAIN====================================================================
    '====================================================================================================================================================
    Public Function SubMotore(file_config_azienda, mainDirFolder, primoAvvio)
        If primoAvvio Then Console.WriteLine("Start OK")
        System.Threading.Thread.Sleep(2000)
        Me.primoAvvio = primoAvvio
        generalDirFolder = mainDirFolder
        fileConfigPath = mainDirFolder & file_config_azienda

        docFirmati = GetSettingItem(fileConfigPath, "$docfirmati")
        flagDownload = GetSettingItem(fileConfigPath, "$flagdownload")
        tipoPackConfig = GetSettingItem(fileConfigPath, "$tipopack")
        avvioAuto = GetSettingItem(fileConfigPath, "$avvioauto")
        ' GetSettingItem returns Nothing for a missing key, which CInt turns into 0. A non-numeric
        ' value throws here, outside any Try, and ends the pass.
        sleepInfiniteLoop = CInt(GetSettingItem(fileConfigPath, "$sleeptime"))
        numTextBoxDl = CInt(GetSettingItem(fileConfigPath, "$numtextboxdl"))
        numTextBoxUl = CInt(GetSettingItem(fileConfigPath, "$numtextboxul"))
        levelLogConfig = CInt(GetSettingItem(fileConfigPath, "$levellogconfig"))
        unzip = GetSettingItem(fileConfigPath, "$unzip")
        backupFile = GetSettingItem(fileConfigPath, "$backupfile")

        hideConsole(avvioAuto)
        getPathsUl(varListDirDocUl, varListTipoDoc, varListNomeUtenteUl, varListPwdUl)
        If forceStop = False Then
            getPathsDl(varListdirDocDl, varListDirDocFtpDl, varListNomeUtenteDl, varListPwdDl)
            If forceStop = False Then
                Dim k As Integer
                createLogFileConfig()
                ' Writes one upload log per accepted slot, stepping the field i so that
                ' createLogFileUpload names each file after its own slot's folder.
                For i = 1 To elabDirPathUpload.Count
                    createLogFileUpload()
                Next
                For k = 1 To elabDirPathDownload.Count
                    createLogFileDownload(k, "dirName")
                Next
                arrLogGeneral.Add("")
                arrLogGeneral.Add("")
                arrLogGeneral.Add("_**********************************************************************************************************************************************")

                ' The summary is added after the startup logs have been written. On a first start
                ' it heads the logs written later in this pass, and the Clear at the end drops it.
                debugInfoLogGeneral()

                ' Clears leftovers from every staging folder so that a package only holds files
                ' copied during this pass.
                EmptyElabFolder()
            End If
        End If

        ' An empty or missing $url skips upload and download entirely and only logs a
        ' configuration error.
        If GetSettingItem(fileConfigPath, "$url") <> "" Then

            ' Only "S" gives "true"; any other value gives "false".
            If docFirmati = "S" Then
                docFirmati = "true"
            Else
                docFirmati = "false"
            End If

            If forceStop = True Then

                arrLogErrUpload.Add("ATTENZIONE, PROCEDURA ARRESTATA A CAUSA DI UN'ANOMALIA. CONTROLLARE I PATH INSERITI NEL CONFIG.")
                createLogFileUpload()
                ' The message box blocks until it is dismissed, and the function then returns
                ' without downloading.
                MsgBox("ATTENZIONE, PROCEDURA ARRESTATA A CAUSA DI UN'ANOMALIA. CONTROLLARE I PATH INSERITI NEL CONFIG. Per ulteriori info guardare i file di log", MsgBoxStyle.Critical, "ERRORE fe_pdv")
                Exit Function
            End If
            Try
                Dim dirExist, condConn As Boolean
                Dim dirConnect As Object
                Dim currentDate, localDirFile As String
                Dim files() As String

                ' One iteration per accepted upload slot; the field i set here is what the
                ' packaging and sending methods read.
                For i = 1 To elabDirPathUpload.Count
                    debugInfoLog("Variabile 'i' ciclo Main per upload:" & i, 9, levelLogConfig, "ul")

                    currentDate = Now.ToString("yyyyMMddHHmmssfffffff")
                    localDirFile = GetSettingItem(fileConfigPath, "$dirdocul" & i)

                    condConn = False

                    dirExist = False

                    localDirFile = GetSettingItem(fileConfigPath, "$dirdocul" & i)

                    ' For a UNC path the host is pinged first, and only a reachable host gets a
                    ' "net use" connection. A local path counts as reachable without any check.
                    dirConnect = checkSharedFolder(localDirFile, getNomeUtenteCondivisa("Ul", i))

                    If dirConnect Then
                        condConn = connectToSharedFolder(localDirFile, i, "Ul")
                    Else
                        arrLogErrConfig.Add("Errore cartella di rete download offline o inesistente: " & localDirFile)
                        dirExist = True
                    End If

                    If dirExist = False Then

                        If dirExist = True Then

                            arrLogErrConfig.Add("DIRECTORY LOCALE NON TROVATA")
                        Else
                            ' GetFiles lists only the top-level files, so the staging, reject, xml
                            ' and old subfolders are not scanned. A UBound of -1 means the folder
                            ' holds no files.
                            If UBound(System.IO.Directory.GetFiles(varListDirDocUl(i - 1))) <> -1 Then

                                files = System.IO.Directory.GetFiles(varListDirDocUl(i - 1))

                                For Each localFileToUpl As String In files

                                    ' A package left here by a failed upload is sent again as it is
                                    If Path.GetFileName(localFileToUpl).StartsWith("submission_") And localFileToUpl.EndsWith(".zip") Then
                                        createdZip.Add(Path.GetFileName(localFileToUpl))
                                        Continue For
                                    End If

                                    ' A file still held open elsewhere, for example while it is
                                    ' being copied in, is skipped in this pass and tried again in
                                    ' the next one.
                                    If FileIsDone(localFileToUpl) Then

                                        Dim fileName, dirPath As String

                                        fileName = Path.GetFileName(localFileToUpl)
                                        dirPath = Path.GetDirectoryName(localFileToUpl)

                                        ' Every character other than ASCII letters, digits, "-",
                                        ' "/" and "." becomes "_", and the name is then
                                        ' lowercased. For example, "Fattura 01(a).XML" becomes
                                        ' "fattura_01_a_.xml".
                                        fileName = System.Text.RegularExpressions.Regex.Replace(fileName, "[^A-Za-z0-9\-/\./]", "_")
                                        fileName = fileName.ToLower
                                        ' Mono's Rename refuses a target that already exists, even the same file
                                        If fileName <> Path.GetFileName(localFileToUpl) Then Rename(localFileToUpl, dirPath & "\" & fileName)
                                        localFileToUpl = dirPath & "\" & fileName

                                        ' The limit is inclusive, so a file of exactly 4000000
                                        ' bytes is still packed.
                                        If FileLen(localFileToUpl) <= maxSizeFile Then
                                            ' The file is copied into staging and later deleted
                                            ' from the upload folder. After a pass, the upload
                                            ' folder keeps only files that were locked, plus
                                            ' unsent packages.
                                            My.Computer.FileSystem.CopyFile(localFileToUpl, elabDirPathUpload(i - 1) & "\" & Path.GetFileName(localFileToUpl))

                                            debugInfoLog(Environment.NewLine & "elab File: " & Path.GetFileName(localFileToUpl) & " - size: " & FileLen(localFileToUpl) & Environment.NewLine, 9, levelLogConfig, "ul")

                                            filesSize = filesSize + FileLen(localFileToUpl)

                                            debugInfoLog(filesSize / 1000000, 9, levelLogConfig, "ul")

                                            ' The package is closed right after the file that
                                            ' crossed the limit. The manifest comes first, then
                                            ' the zip, then the staging folder is emptied: the zip
                                            ' takes everything in the folder, and the next package
                                            ' must start empty.
                                            If filesSize > maxSizeZip Then
                                                CreateXml()
                                                CreateZip(varListDirDocUl)
                                                EmptyElabFolder()
                                                filesSize = 0
                                            End If

                                            My.Computer.FileSystem.DeleteFile(localFileToUpl)

                                            debugInfoLog("File locale eliminato: " & localFileToUpl, 9, levelLogConfig, "ul")

                                        Else
                                            ' An oversized file is logged, moved to the slot's
                                            ' reject folder and reported in red on the console; it
                                            ' is not deleted.
                                            arrLogErrUpload.Add("Errore, il file: " & Path.GetFileName(localFileToUpl) & " e' maggiore di " & maxSizeFile / 1000000 & "MB")
                                            moveDirReject(varListDirDocUl(i - 1), Path.GetFileName(localFileToUpl))
                                            Console.ForegroundColor = ConsoleColor.Red
                                            Console.WriteLine(Date.Now & " - " & "Errore, il file: " & Path.GetFileName(localFileToUpl) & " e' maggiore di " & maxSizeFile / 1000000 & "MB")
                                            Console.ForegroundColor = ConsoleColor.DarkBlue
                                        End If
                                    Else
                                        System.Threading.Thread.Sleep(100)
                                    End If


                                Next

                                ' Files left below the size limit form a last, smaller package for
                                ' this slot.
                                If System.IO.Directory.GetFiles(elabDirPathUpload(i - 1)).Length > 0 Then
                                    CreateXml()

                                    CreateZip(varListDirDocUl)

                                    EmptyElabFolder()
                                End If
                                ' This slot's folder connection is released before sending;
                                ' SendZipFtp checks and connects again on its own.
                                closeConnSharedFolder(condConn)
                                ' Sends every package named in createdZip, including those picked
                                ' up again from earlier passes, from this slot's folder.
                                SendZipFtp()
                            Else
                                debugInfoLog("Cartella vuota: " & varListDirDocUl(i - 1), 9, levelLogConfig, "ul")
                            End If
                            debugInfoLog("", 1, levelLogConfig, "ul")
                            debugInfoLog("Operazione completata!!", 1, levelLogConfig, "ul")
                            debugInfoLog("", 1, levelLogConfig, "ul")
                        End If

                    Else

                        arrLogErrConfig.Add("ERRORE, path non trovato: " & varListDirDocUl(i - 1))
                    End If
                    ' The upload log for this slot is written after each slot, and its buffers are
                    ' cleared so the next slot's log starts empty.
                    If flagLog = "S" Then
                        createLogFileUpload()
                        arrLogErrUpload.Clear()
                        arrLogUploadInfo.Clear()
                    End If

                    ' pulitura array quando scrivo su file
                    Dim errLine As String

                    ' The config log is opened only when at least one non-empty config error is
                    ' pending; the list is cleared either way.
                    For Each errLine In arrLogErrConfig
                        If errLine <> "" Then
                            createLogFileConfig()
                            Exit For
                        End If
                    Next

                    arrLogErrConfig.Clear()

                Next

                ' The For loop leaves i one past the last slot. Setting it back to Count keeps i -
                ' 1 a valid index for any method that reads the field afterwards.
                i = elabDirPathUpload.Count

                ' Downloading runs after all uploads, and only when $flagdownload is "S".
                If flagDownload = "S" Then
                    DownloadZip()
                End If
                ' Clearing the summary means it only reaches the logs written during the pass that
                ' built it.
                arrLogGeneral.Clear()
                numCicliCompleti = numCicliCompleti + 1

                debugInfoLog(numCicliCompleti & " cicli completato con successo", 1, levelLogConfig, "ul")

            Catch ex As Exception
                ' An exception ends the remaining slots and the download. Its message waits in
                ' arrLogErrUpload until the next createLogFileUpload call writes it.
                arrLogErrUpload.Add("ERRORE FATALE NELLA FUNZIONE Main(), Err: " & ex.Message)
            End Try

        Else
            arrLogErrConfig.Add("ERRORE, COMPLETARE CORRETTAMENTE I CAMPI OBBLIGATORI NEL CONFIGURATORE!")
            createLogFileConfig()
        End If

        ' With $avvioauto set to "N", the console shows the running totals of this instance, not
        ' just this pass.
        If avvioAuto = "N" Then
            Console.WriteLine("")
            Console.WriteLine("Pacchetti inviati: " & successSend)
            Console.WriteLine("File scaricati: " & successDownload)
            Console.WriteLine("")
        End If

    End Function

    ''' <summary>
    ''' Tests whether a file can be opened for reading with no sharing; any failure (locked,
    ''' missing, no access) returns False. The Close sits in its own Try because f is still Nothing
    ''' when the open failed.
    ''' </summary>
    Public Function FileIsDone(ByVal path As String) As Boolean
        Dim f As FileStream = Nothing
        Try
            f = File.Open(path, FileMode.Open, FileAccess.Read, FileShare.None)
        Catch
            Return False
        Finally
            Try
                f.Close()
            Catch
            End Try
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Writes the manifest submission_index_&lt;timestamp&gt;.xml into the current slot's staging
    ''' folder, describing every other file there. The timestamp has 21 digits, from the year down
    ''' to ten-millionths of a second, and also serves as the ID of SelfDescription and VdV.
    ''' Elements written with empty text, such as the Hash under SourceIdV and every Result block,
    ''' appear with no content.
    ''' </summary>
    Public Function CreateXml() As Boolean
        Dim writer As XmlWriter
        Dim settings As XmlWriterSettings = New XmlWriterSettings()
        settings.Indent = True
        Dim currentDate As String = Now.ToString("yyyyMMddHHmmssfffffff")
        ' The staging path already ends with a backslash, so the manifest is created inside that
        ' folder.
        Dim xmlPath = elabDirPathUpload(i - 1) & "submission_index_" & currentDate & ".xml"
        writer = XmlWriter.Create(xmlPath, settings)

        Try
            writer.WriteStartDocument()
            writer.WriteStartElement("PdV")
            writer.WriteAttributeString("version", "1.0.0")

            '===================================================
            '===================SELF DESCRIPTION==============================
            '===================================================
            writer.WriteStartElement("SelfDescription")
            writer.WriteElementString("ID", currentDate)

            writer.WriteStartElement("CreatingApplication")
            writer.WriteElementString("Name", GetSettingItem(fileConfigPath, "$swnome"))
            writer.WriteElementString("Version", GetSettingItem(fileConfigPath, "$swver"))
            writer.WriteElementString("Producer", GetSettingItem(fileConfigPath, "$swprod"))
            writer.WriteEndElement()

            writer.WriteStartElement("SourceIdV")
            writer.WriteElementString("ID", "")
            writer.WriteElementString("Path", "")

            writer.WriteStartElement("Hash")
            writer.WriteElementString("Type", "")
            writer.WriteElementString("Value", "")
            writer.WriteEndElement()

            writer.WriteEndElement()

            writer.WriteStartElement("MoreInfo")
            writer.WriteElementString("PdVType", "SUBFE")

            writer.WriteStartElement("DataOwner")
            writer.WriteElementString("Name", GetSettingItem(fileConfigPath, "$aznome"))
            writer.WriteElementString("FiscalCode", GetSettingItem(fileConfigPath, "$azcofis"))
            writer.WriteElementString("VatNumber", GetSettingItem(fileConfigPath, "$azpiva"))
            writer.WriteElementString("IdCompany", GetSettingItem(fileConfigPath, "$azenv"))
            writer.WriteEndElement()

            writer.WriteStartElement("PdvProducer")
            writer.WriteElementString("Name", GetSettingItem(fileConfigPath, "$pdvprodnome"))
            writer.WriteElementString("FiscalCode", GetSettingItem(fileConfigPath, "$pdvprodcofis"))
            writer.WriteElementString("VatNumber", GetSettingItem(fileConfigPath, "$pdvprodpiva"))
            writer.WriteEndElement()

            writer.WriteEndElement() 'moreInfo
            writer.WriteEndElement() 'selfDescription

            '===================================================
            '===================VDV==============================
            '===================================================
            writer.WriteStartElement("VdV")
            writer.WriteElementString("ID", currentDate)

            writer.WriteStartElement("VdVGroup")
            writer.WriteElementString("ID", GetSettingItem(fileConfigPath, "$vdvid"))
            writer.WriteElementString("Label", GetSettingItem(fileConfigPath, "$vdvnome"))
            writer.WriteElementString("Description", GetSettingItem(fileConfigPath, "$vdvdesc"))
            writer.WriteEndElement()

            writer.WriteStartElement("MoreInfo")
            writer.WriteStartElement("Result")
            writer.WriteStartElement("TimeReference")
            writer.WriteElementString("TimeInfo", "")
            writer.WriteEndElement()
            writer.WriteElementString("ReturnCode", "")
            writer.WriteElementString("ReturnString", "")
            writer.WriteElementString("ReturnErr", "")
            writer.WriteElementString("ReturnId", "")
            writer.WriteEndElement()
            writer.WriteEndElement() 'moreInfo
            writer.WriteEndElement() 'VdV


            '================ELABORAZIONE FILES==============
            For Each elabFile In System.IO.Directory.GetFiles(elabDirPathUpload(i - 1))

                ' The manifest itself sits in the folder being listed, so it is skipped to keep it
                ' from describing itself.
                If Path.GetFullPath(elabFile) = Path.GetFullPath(xmlPath) Then Continue For


                writer.WriteStartElement("FileGroup")
                writer.WriteStartElement("File")
                writer.WriteElementString("Path", Path.GetFileName(elabFile))
                ' Each listed name is also kept in elabFiles for MoveElabFiles.
                elabFiles.Add(Path.GetFileName(elabFile))

                ' SHA-256 of the file's bytes, written by PrintByteArray as 64 lowercase hex
                ' characters.
                Dim o As SHA256 = SHA256.Create
                Dim fs As FileStream
                fs = File.OpenRead(elabFile)
                fs.Position = 0
                Dim hashBytes() As Byte = o.ComputeHash(fs)
                fs.Close()

                writer.WriteStartElement("Hash")
                writer.WriteElementString("Type", "SHA-256")
                writer.WriteElementString("Value", PrintByteArray(hashBytes))
                writer.WriteEndElement()

                writer.WriteStartElement("MoreInfo")
                writer.WriteElementString("Function", "I")
                writer.WriteElementString("AttachId", (Path.GetFileName(elabFile)))
                writer.WriteElementString("AttachType", "XPA")
                writer.WriteElementString("MimeType", "application/xml")
                writer.WriteElementString("Signed", docFirmati)
                writer.WriteElementString("Send", "true")

                writer.WriteStartElement("Result")
                writer.WriteStartElement("TimeReference")
                writer.WriteElementString("TimeInfo", "")
                writer.WriteEndElement()
                writer.WriteElementString("ReturnCode", "")
                writer.WriteElementString("ReturnString", "")
                writer.WriteElementString("ReturnErr", "")
                writer.WriteElementString("ReturnId", "")
                writer.WriteEndElement()

                writer.WriteEndElement() 'moreInfo
                writer.WriteEndElement() 'file

                writer.WriteStartElement("MoreInfo")
                writer.WriteElementString("ID", (Path.GetFileName(elabFile)))

                ' Reads $tipodoc<n> through the key name stored for the current slot; "tipoDoc2",
                ' for example, becomes "$tipodoc2".
                writer.WriteElementString("DocType", GetSettingItem(fileConfigPath, "$" & LCase(varListConfigTipoDoc(i - 1))))

                ' Characters that are not date-format letters are copied literally, so this yields
                ' the last day of the current year, "<year>-12-31".
                writer.WriteElementString("ExerciseDate", Now.ToString("yyyy-12-31"))
                writer.WriteElementString("Function", "I")

                writer.WriteStartElement("Result")
                writer.WriteStartElement("TimeReference")
                writer.WriteElementString("TimeInfo", "")
                writer.WriteEndElement()
                writer.WriteElementString("ReturnCode", "")
                writer.WriteElementString("ReturnString", "")
                writer.WriteElementString("ReturnErr", "")
                writer.WriteElementString("ReturnId", "")
                writer.WriteEndElement()

                writer.WriteStartElement("MetaData")
                writer.WriteEndElement()

                writer.WriteEndElement() 'moreInfo
                writer.WriteEndElement() 'FileGroup

            Next

            ' ============Process===========
            writer.WriteStartElement("Process")
            writer.WriteStartElement("TimeReference")
            ' Local time in ISO-like form; the zzz part adds the UTC offset as +hh:mm.
            writer.WriteElementString("TimeInfo", Now.ToString("yyyy-MM-ddTHH:mm:sszzz"))
            writer.WriteEndElement()
            writer.WriteStartElement("MoreInfo")

            ' Reads the public checkip.dyndns.org page and strips its HTML, leaving only the
            ' address for IpSource. Any failure leaves IpSource empty instead of stopping the
            ' manifest.
            Dim client As Net.WebClient = New Net.WebClient
            client.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR1.0.3705;)")
            Dim response As IO.Stream

            Dim address As String = "http://checkip.dyndns.org/"

            Dim proxy As System.Net.IWebProxy
            proxy = System.Net.WebRequest.GetSystemWebProxy()
            proxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials
            client.Proxy = proxy
            ' The later assignment wins, so the request goes out with no proxy.
            client.Proxy = Nothing
            Dim myIP As String = ""
            Try
                response = client.OpenRead(address)
                Dim strReader As StreamReader = New StreamReader(response)
                myIP = strReader.ReadToEnd()

                myIP = myIP.Replace("<html><head><title>Current IP Check</title></head><body>", "").Replace("</body></html>", "").Replace("Current IP Address: ", "").Replace(vbCr, "").Replace(vbLf, "").ToString
                response.Close()
                strReader.Close()

            Catch ex As Exception

            End Try
            writer.WriteElementString("IpSource", myIP)

            writer.WriteEndElement() 'moreInfo
            writer.WriteEndElement() 'process
            '============================

            writer.WriteEndElement()

            writer.WriteEndDocument()
        Finally
            ' Disposing the writer flushes and closes the file, which has to happen before
            ' CreateZip reads the folder.
            If Not (writer Is Nothing) Then writer.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Zips the whole staging folder, manifest included, into the upload folder. The name is
    ''' submission_pack_&lt;timestamp&gt;.zip when $tipopack is "sdi" and
    ''' submission_int_pack_&lt;timestamp&gt;.zip otherwise. Both start with "submission_", which is
    ''' how SubMotore recognises an unsent package in the next pass. The name goes into createdZip
    ''' and, with $backupfile set to "S", a copy goes into the old folder.
    ''' </summary>
    Public Function CreateZip(varListDirDocUl) As Boolean
        If tipoPackConfig = "sdi" Then
            tipoPack = "submission_pack_"
        Else
            tipoPack = "submission_int_pack_"
        End If
        Dim zipPath = tipoPack & Now.ToString("yyyyMMddHHmmssfffffff") & ".zip"

        ' CreateFromDirectory needs an existing source folder, so a staging folder that has
        ' disappeared is created again first.
        If Not System.IO.Directory.Exists(elabDirPathUpload(i - 1)) = True Then
            My.Computer.FileSystem.CreateDirectory(elabDirPathUpload(i - 1))
        End If

        System.IO.Compression.ZipFile.CreateFromDirectory(elabDirPathUpload(i - 1), mainDirPath(i - 1) & zipPath)

        createdZip.Add(zipPath)
        If backupFile = "S" Then
            backupFileZip(zipPath, mainDirPath(i - 1))
        End If
    End Function

    ''' <summary>
    ''' Prepares one accepted slot, with x as its 1-based index in the given list. For "ul" (any
    ''' case) it makes the entry end with a backslash, changing the list in place. It then creates
    ''' the log, staging, reject and xml folders as needed and appends their paths to the parallel
    ''' lists. It must therefore run once per slot, in slot order. For "dl" (lower case only) it
    ''' adds the trailing backslash and creates the local download folder if it is missing.
    ''' </summary>
    Public Function checkAllPath(ByVal varListDirDocGenerale, ByVal x, ByVal typeFolder)


        '======================================================================================================================================
        '======================================================================================================================================
        '================================================= CREO LE CARTELLE NON PRESENTIO LE AGGIUSTO ==================================================
        '======================================================================================================================================
        '======================================================================================================================================
        If UCase(typeFolder) = "UL" Then

            If Right(varListDirDocGenerale(x - 1), 1) <> "\" Then
                varListDirDocGenerale(x - 1) = varListDirDocGenerale(x - 1) & "\"
            End If

            mainDirPath.Add(varListDirDocGenerale(x - 1))

            If Not Directory.Exists(generalDirFolder & dirLog) Then
                Directory.CreateDirectory(generalDirFolder & dirLog)
            End If

            If Not Directory.Exists(varListDirDocGenerale(x - 1) & elabDirName & "\") Then
                Directory.CreateDirectory(varListDirDocGenerale(x - 1) & elabDirName & "\")
            End If

            elabDirPathUpload.Add(varListDirDocGenerale(x - 1) & elabDirName & "\")

            If Not Directory.Exists(varListDirDocGenerale(x - 1) & rejectDirName) Then
                Directory.CreateDirectory(varListDirDocGenerale(x - 1) & rejectDirName)
            End If
            rejectDirPath.Add(varListDirDocGenerale(x - 1) & rejectDirName & "\")

            If Not Directory.Exists(varListDirDocGenerale(x - 1) & xmlDirName) Then
                Directory.CreateDirectory(varListDirDocGenerale(x - 1) & xmlDirName)
            End If
            xmlDirPath.Add(varListDirDocGenerale(x - 1) & xmlDirName & "\")

        ElseIf typeFolder = "dl" Then

            ' The trailing backslash lets DownloadZip build a target path as folder & name.
            If Right(varListDirDocGenerale(x - 1), 1) <> "\" Then
                varListDirDocGenerale(x - 1) = varListDirDocGenerale(x - 1) & "\"
            End If

            If Not Directory.Exists(varListDirDocGenerale(x - 1)) Then
                My.Computer.FileSystem.CreateDirectory(varListDirDocGenerale(x - 1) & "\")

                debugInfoLog("Attenzione, la seguente directory e' stata creata perche' inesistente: " & varListdirDocDl(x - 1), 1, levelLogConfig, "dl")
            End If
        End If

        '======================================================================================================================================
        '======================================================================================================================================
        '================================================= FINE CREAZIONE CARTELLE ============================================================
        '======================================================================================================================================
        '======================================================================================================================================


    End Function


    ''' <summary>
    ''' Moves each name recorded in elabFiles from the current slot's xml folder into its staging
    ''' folder, overwriting any file of the same name.
    ''' </summary>
    Public Function MoveElabFiles() As Boolean
        Dim file As Object

        For Each file In elabFiles
            My.Computer.FileSystem.MoveFile(xmlDirPath(i - 1) & file, elabDirPathUpload(i - 1) & file, True)
        Next

    End Function



    ''' <summary>
    ''' Moves filePath\fileName into the current slot's reject folder, replacing any file of that
    ''' name, and recreates the reject folder if it was removed.
    ''' </summary>
    Public Function moveDirReject(ByVal filePath, ByVal fileName)
        If Not Directory.Exists(rejectDirPath(i - 1)) Then
            Directory.CreateDirectory(rejectDirPath(i - 1))
        End If
        My.Computer.FileSystem.MoveFile(filePath & "\" & fileName, rejectDirPath(i - 1) & fileName, True)

        debugInfoLog("File spostato nella cartella reject perche' superava il peso consentito(" & maxSizeFile & "): " & rejectDirPath(i - 1) & fileName, 1, levelLogConfig, "ul")
    End Function



    ''' <summary>
    ''' Two hex digits per byte, lowercased at the end; for example, the bytes 0x0A and 0xFF give
    ''' "0aff".
    ''' </summary>
    Public Function PrintByteArray(ByVal array() As Byte) As Object

        Dim s As String = ""

        For i As Integer = 0 To array.Length - 1
            s += array(i).ToString("X2")
        Next
        Return s.ToLower
    End Function

    ''' <summary>
    ''' Returns the quoted value from the last line that starts with Identifier followed by "=" or "
    ''' =". Runs of two or more whitespace characters are first collapsed into one space, so "$url
    ''' =  'x'" still matches. Because "=" must follow the key, "$dirdocul1" does not match a
    ''' "$dirdocul10" line. A missing file, a missing key or an unquoted value leaves the result
    ''' unassigned, so Nothing is returned, which VB string comparisons treat like "".
    ''' </summary>
    Public Function GetSettingItem(File As String, Identifier As String) As String
        Dim Line As String
        Dim Output As String = ""
        Dim localSpace As Integer

        If System.IO.File.Exists(File) = True Then
            Dim objReader As New System.IO.StreamReader(File)
            Do While objReader.Peek() <> -1
                Line = System.Text.RegularExpressions.Regex.Replace(objReader.ReadLine(), "\s{2,}", " ")
                If Line.StartsWith(Identifier & "=") Or Line.StartsWith(Identifier & " =") Then
                    Dim start As Integer = Line.IndexOf("'")
                    Dim last As Integer = Line.LastIndexOf("'")
                    If start = -1 Then
                        start = Line.IndexOf(Chr(34))
                        last = Line.LastIndexOf(Chr(34))
                    End If
                    ' Two distinct quote positions are needed. For "$swver = '1.2'", start is 9
                    ' and last is 13, so Substring(10, 3) gives "1.2"; a \\ or \' inside the value
                    ' is then reduced to its second character.
                    If start <> -1 And last <> -1 And start <> last Then
                        localSpace = last - start
                        Output = System.Text.RegularExpressions.Regex.Replace(Line.Substring(start + 1, localSpace - 1), "\\([\\'])", "$1")
                    End If
                End If
            Loop
            objReader.Close()
        Else
            GetSettingItem = ""
            Exit Function
        End If

        If Output <> "" Then
            GetSettingItem = Output
        Else

        End If
    End Function

    ''' <summary>
    ''' Deletes every file in every upload slot's staging folder, not only the current one. An error
    ''' in one folder is ignored and the loop moves on to the next; the local i leaves the field
    ''' untouched.
    ''' </summary>
    Public Function EmptyElabFolder() As Boolean
        Dim i As Integer

        For i = 1 To elabDirPathUpload.Count()
            Try
                Dim files As String
                Dim dirFiles = System.IO.Directory.GetFiles(elabDirPathUpload(i - 1))

                For Each files In dirFiles
                    My.Computer.FileSystem.DeleteFile(files)
                Next
            Catch
            End Try
        Next
    End Function

    Public Function SendZipFtp() As Boolean
        Dim zipFile As Object

        Dim checkDir As Boolean
        Dim dirLocalDl As Object = mainDirPath(i - 1)

        checkDir = False
        Dim closingConnection As Boolean = False

        Dim dirExist As Object = checkSharedFolder(dirLocalDl, getNomeUtenteCondivisa("Ul", i))

        If dirExist Then
            closingConnection = connectToSharedFolder(dirLocalDl, i, "Ul")
        Else
            arrLogErrConfig.Add("Attenzione cartella di rete download offline o inesistente: " & dirLocalDl)
            checkDir = True
        End If

        If Not checkDir Then
            For Each zipFile In createdZip
                Try

                    Dim urlZip As Object = mainDirPath(i - 1) & zipFile

                    Dim fileData() As Byte = File.ReadAllBytes(urlZip)
                    debugInfoLog(urlZip, 9, levelLogConfig, "ul")
                    Dim ftpaddress = "ftp://" & GetSettingItem(fileConfigPath, "$url") & "/send/fe/" & Path.GetFileName(zipFile)
                    Dim ftp As FtpWebRequest = FtpWebRequest.Create(ftpaddress)
                    ftp.Credentials = New NetworkCredential(GetSettingItem(fileConfigPath, "$utente"), GetSettingItem(fileConfigPath, "$password"))
                    ftp.Method = WebRequestMethods.Ftp.UploadFile
                    ftp.Proxy = Nothing
                    Dim reqStream As Stream = ftp.GetRequestStream()
                    reqStream.Write(fileData, 0, fileData.Length)
                    reqStream.Close()
                    reqStream.Dispose()
                    ' GetResponse completes the transfer, and an error reply throws here, so the
                    ' local delete below is skipped for that package.
                    Dim resp As FtpWebResponse = ftp.GetResponse()

                    debugInfoLog(resp.StatusCode, 9, levelLogConfig, "ul")
                    resp.Close()
                    File.Delete(urlZip)
                    System.Console.WriteLine(Date.Now & " - " & "Pacchetto inviato con successo: " & Path.GetFileName(zipFile))
                    successSend = successSend + 1
                Catch ex As Exception
                    arrLogErrConfig.Add("Errore, path Upload FTP erratoftp://" & GetSettingItem(fileConfigPath, "$url") & "/send/fe/" & Path.GetFileName(zipFile) & "  EX: " & ex.Message)
                    arrLogErrConfig.Add("Controllare se ci sono pacchetti .ZIP in sospeso")
                    System.Console.WriteLine(Date.Now & " - " & "Errore nell'invio di un pacchetto, per ulteriori informazioni guardare il file: 'log_file_Config_dataAnnoMese'")
                End Try
            Next

        End If

        closeConnSharedFolder(closingConnection)
        createdZip.Clear()
    End Function

    ''' <summary>
    ''' Adds a timestamped line to the upload or download info buffer when levelLogConfig is at
    ''' least levelAssigned. A tipeLog other than "ul" or "dl" is dropped. For example, with a
    ''' configured level of 1, a level-9 message is discarded. The levelLogConfig parameter shadows
    ''' the field, which callers pass in.
    ''' </summary>
    Public Function debugInfoLog(ByVal varLog, ByVal levelAssigned, ByVal levelLogConfig, ByVal tipeLog)
        Dim stringToAdd As String
        Dim stringToAdd2 As String
        If (levelLogConfig >= levelAssigned) And tipeLog = "ul" Then

            stringToAdd = Now.ToString("dd/MM/yyyy_HH:mm:ss") & "  -  " & varLog
            arrLogUploadInfo.Add(stringToAdd)
        ElseIf (levelLogConfig >= levelAssigned) And tipeLog = "dl" Then

            stringToAdd2 = Now.ToString("dd/MM/yyyy_HH:mm:ss") & "  -  " & varLog
            arrLogDownloadInfo.Add(stringToAdd2)
        End If

    End Function


    ''' <summary>
    ''' Appends a readable summary of the active settings to arrLogGeneral. Sizes are shown in MB by
    ''' dividing bytes by 1000000, so 9000000 appears as 9MB, and sleeps in seconds by dividing
    ''' milliseconds by 1000.
    ''' </summary>
    Public Function debugInfoLogGeneral()

        arrLogGeneral.Add("Log Info: " & Now.ToString("dd/MM/yyyy_HH:mm:ss"))
        arrLogGeneral.Add("")
        arrLogGeneral.Add("Path config config: " & fileConfigPath)
        arrLogGeneral.Add("Max size Zip: " & maxSizeZip / 1000000 & "MB")
        arrLogGeneral.Add("Max size File: " & maxSizeFile / 1000000 & "MB")
        arrLogGeneral.Add("Sleep controllo file in copiatura: " & sleepCheckSizeFile / 1000 & "Secondi")
        arrLogGeneral.Add("Doc dormati: " & docFirmati)
        arrLogGeneral.Add("Flag download: " & flagDownload)
        arrLogGeneral.Add("Tipo pack: " & tipoPack)
        arrLogGeneral.Add("Avvio Automatico: " & avvioAuto)
        arrLogGeneral.Add("Sleep fine ciclo infinito: " & sleepInfiniteLoop / 1000 & "Secondi")
        arrLogGeneral.Add("Max size File: " & maxSizeFile / 1000000 & "MB")
        arrLogGeneral.Add("Numero percorsi Download impostati sul config: " & numTextBoxDl)
        arrLogGeneral.Add("Numero percorsi Upload impostati sul config: " & numTextBoxUl)
        arrLogGeneral.Add("Flag log (S/N): " & flagLog)
        arrLogGeneral.Add("Livello log (1-9): " & levelLogConfig)
        arrLogGeneral.Add("")

    End Function

    ''' <summary>
    ''' Scans upload slots 1 to numTextBoxUl. A slot is accepted when $dirdocul&lt;n&gt; and
    ''' $tipodoc&lt;n&gt; are set and the folder exists; a relative path is resolved from the
    ''' current directory. It is appended at the next free index c and prepared by checkAllPath, so
    ''' skipped slots leave no gaps: valid slots 1 and 3 end up at indexes 0 and 1. Each slot's
    ''' share connection is released in the Finally block.
    ''' </summary>
    Public Function getPathsUl(ByVal varListDirDocUl, ByVal varListTipoDoc, ByVal varListNomeUtenteUl, ByVal varListPwdUl)
        Dim sharedDirUl As String
        Dim i As Integer
        Dim c As Integer = 1
        Dim currentDate As String = Now.ToString("yyyyMMddHHmmssfffffff")

        Dim dirConnect As Boolean = False
        Dim closeConnection As Boolean = False

        For i = 1 To numTextBoxUl
            Try
                sharedDirUl = GetSettingItem(fileConfigPath, "$dirdocul" & i)

                Dim dirConnection As Object = checkSharedFolder(sharedDirUl, getNomeUtenteCondivisa("Ul", i))

                If dirConnection Then
                    dirConnect = connectToSharedFolder(sharedDirUl, i, "Ul")
                Else
                    arrLogErrConfig.Add("Errore cartella di rete download offline o inesistente: " & sharedDirUl)
                    closeConnection = True
                End If

                If closeConnection = False Then
                    If (GetSettingItem(fileConfigPath, "$dirdocul" & i) <> "") And (GetSettingItem(fileConfigPath, "$tipodoc" & i) <> "") And Directory.Exists(Path.Combine(Environment.CurrentDirectory, GetSettingItem(fileConfigPath, "$dirdocul" & i))) Then
                        varListDirDocUl.add("dirDoc" & i)
                        varListTipoDoc.add("tipoDoc" & i)
                        varListConfigTipoDoc.Add("tipoDoc" & i)
                        varListDirDocUl(c - 1) = Path.Combine(Environment.CurrentDirectory, GetSettingItem(fileConfigPath, "$dirdocul" & i))
                        varListTipoDoc(c - 1) = (GetSettingItem(fileConfigPath, "$tipodoc" & i))
                        debugInfoLog("Percorso cartella FTP per Upload: " & varListDirDocUl(c - 1), 1, levelLogConfig, "ul")
                        debugInfoLog("Tipo di documento di Upload: " & varListTipoDoc(c - 1), 1, levelLogConfig, "ul")

                        checkAllPath(varListDirDocUl, c, "ul")

                        c = c + 1
                    Else

                        ' Both timestamps share the 21-digit format and are subtracted as numbers.
                        ' The seconds digit carries a weight of 10000000 there, so within the same
                        ' minute a difference of 20000000 is two seconds since the scan began.
                        If (Now.ToString("yyyyMMddHHmmssfffffff") - currentDate) > 20000000 Then
                            arrLogErrConfig.Add("ERRORE, PATH SBAGLIATO O CARTELLA UL. CONDIVISA OFFLINE. CONTROLLARE I PATH INSERITI NEL CONFIG.")
                        End If

                        If (GetSettingItem(fileConfigPath, "$dirdocul" & i) = "") And (GetSettingItem(fileConfigPath, "$tipodoc" & i) = "") Then
                            arrLogErrConfig.Add("Errore campo vuoto o path sbagliato, controllare le TextBox UL. del file Config.")
                        End If
                    End If
                End If
            Catch ex As Exception
                arrLogErrConfig.Add("Errore percorsi upload: " & ex.Message & ", controllare: " & varListTipoDoc(c - 1) & "   " & varListDirDocUl(c - 1))
                Console.ForegroundColor = ConsoleColor.Red
                Console.WriteLine("Errore getPathsUl: " & ex.Message & ", controllare: " & varListDirDocUl(c - 1))
                Console.ForegroundColor = ConsoleColor.DarkBlue
            Finally
                closeConnSharedFolder(dirConnect)
            End Try
        Next i
    End Function

    ''' <summary>
    ''' Scans download slots 1 to numTextBoxDl. Each accepted pair of local folder ($dirdocdl) and
    ''' remote folder ($dirdocftpdl) is read from the keys numbered x, appended at index x - 1 and
    ''' prepared through checkAllPath. Both flags are reset at the start of every iteration, so one
    ''' unreachable share only affects its own iteration.
    ''' </summary>
    Public Function getPathsDl(ByVal varListDirDocDl, ByVal varListDirDocftpDl, ByVal varListNomeUtentedl, ByVal varListPwddl)
        Dim sharedDirDl As String
        Dim i As Integer
        Dim x As Integer = 1
        Dim c As Integer = 1
        Dim currentDate As String = Now.ToString("yyyyMMddHHmmssfffffff")

        Dim closeConnection As Boolean = False

        Dim dirConnection As Boolean = False
        For i = 1 To numTextBoxDl
            closeConnection = False
            dirConnection = False

            Try
                sharedDirDl = GetSettingItem(fileConfigPath, "$dirdocdl" & i)

                Dim dirConnect As Object = checkSharedFolder(sharedDirDl, getNomeUtenteCondivisa("Dl", i))

                If dirConnect Then


                    dirConnection = connectToSharedFolder(sharedDirDl, i, "Dl")

                Else
                    arrLogErrConfig.Add("Errore cartella di rete download offline o inesistente: " & sharedDirDl)
                    closeConnection = True
                End If

                If closeConnection = False Then
                    If (GetSettingItem(fileConfigPath, "$dirdocdl" & x) <> "") And (GetSettingItem(fileConfigPath, "$dirdocftpdl" & x) <> "") Then

                        varListDirDocDl.add("dirDoc" & x)
                        varListDirDocftpDl.add("dirDocftpDl" & x)

                        varListDirDocftpDl(x - 1) = (GetSettingItem(fileConfigPath, "$dirdocftpdl" & x))
                        varListDirDocDl(x - 1) = Path.Combine(Environment.CurrentDirectory, GetSettingItem(fileConfigPath, "$dirdocdl" & x))

                        debugInfoLog("Percorso cartella FTP per download: " & varListDirDocftpDl(x - 1), 1, levelLogConfig, "dl")
                        debugInfoLog("Percorso cartella locale per download: " & varListDirDocDl(x - 1), 1, levelLogConfig, "dl")

                        checkAllPath(varListDirDocDl, x, "dl")
                        x = x + 1
                    Else
                        If (Now.ToString("yyyyMMddHHmmssfffffff") - currentDate) > 20000000 Then
                            arrLogErrConfig.Add("ERRORE, PATH SBAGLIATO O CARTELLA DL. CONDIVISA OFFLINE. CONTROLLARE I PATH INSERITI NEL CONFIG.")
                        End If
                    End If
                End If
            Catch ex As Exception
                arrLogErrConfig.Add("Errore percorsi download: " & ex.Message & ", controllare: " & varListDirDocftpDl(x - 1) & "   " & varListDirDocDl(x - 1))
                Console.ForegroundColor = ConsoleColor.Red
                Console.WriteLine("Errore getPathsDl: " & ex.Message & ", controllare: " & varListDirDocDl(x - 1))
                Console.ForegroundColor = ConsoleColor.DarkBlue
            Finally
                closeConnSharedFolder(dirConnection)
            End Try
        Next i
    End Function


    ''' <summary>
    ''' Appends the pending upload buffers to log_file_&lt;folder&gt;_&lt;yyyy-MM&gt;.txt in the log
    ''' folder, one file per upload folder and month. The order is: the settings summary (when
    ''' primoAvvio is True), an "Errori:" block, the fatal lines, then an "Info generali:" block.
    ''' The error and fatal buffers are cleared here; the caller clears the info buffer. A failure
    ''' to open the file is queued as a fatal upload error rather than thrown.
    ''' </summary>
    Public Function createLogFileUpload()
        Dim dataAnnoMese = Now.ToString("yyyy-MM")
        Dim dataProcedura = Now.ToString("dd/MM/yyyy_HH:mm:ss")

        Dim stringFileUpload As String = varListDirDocUl(i - 1)
        Dim numUpperSlash As Integer
        Dim finalString As String = "inizializzato"
        Dim dirName As String

        ' Strips everything up to the next backslash in turn, with dirName keeping the last
        ' non-empty remainder. For "C:\data\fatture\" the remainders are "data\fatture\",
        ' "fatture\" and then "", so dirName is "fatture\", and the Left below drops its
        ' backslash. The path must end in a backslash, as checkAllPath ensures, for the remainder
        ' to become empty.
        Do While (finalString <> "")
            dirName = finalString
            finalString = stringFileUpload.Substring(stringFileUpload.IndexOf("\") + 1)
            stringFileUpload = finalString
        Loop

        numUpperSlash = dirName.Length

        dirName = Left(dirName, numUpperSlash - 1)

        nameLogFileUpload = generalDirFolder & dirLog & "log_file_" & dirName & "_" & dataAnnoMese & ".txt"


        primoCicloError = True
        primoCicloInfo = True

        Try

            logFileUl = My.Computer.FileSystem.OpenTextFileWriter(nameLogFileUpload, True)
            If primoAvvio = True Then
                For Each line In arrLogGeneral
                    If line <> "" Then
                        logFileUl.WriteLine(line)
                    Else
                        logFileUl.WriteLine("")
                    End If
                Next
            End If

            Dim tipoErrore As String
            Dim num As Integer = 0

            For Each lineFileLog In arrLogErrUpload
                If primoCicloError = True Then
                    logFileUl.WriteLine("")
                    logFileUl.WriteLine("---------------------------------------------------------------------------------------------------------------------------------------------_")
                    logFileUl.WriteLine("")
                    logFileUl.WriteLine("Errori:")
                    logFileUl.WriteLine("")
                    primoCicloError = False
                End If
                If lineFileLog <> "" Then

                    tipoErrore = lineFileLog
                    logFileUl.WriteLine(tipoErrore)
                Else
                    logFileUl.WriteLine("")
                End If

            Next lineFileLog
            arrLogErrUpload.Clear()

            For Each lineFileLog2 In arrLogFatalErrUpload
                If lineFileLog2 <> "" Then
                    Dim tipoErrore2 As String
                    tipoErrore2 = lineFileLog2
                    logFileUl.WriteLine(tipoErrore2)
                Else
                    logFileUl.WriteLine("")
                End If

            Next lineFileLog2
            arrLogFatalErrUpload.Clear()

            For Each lineFileLog3 In arrLogUploadInfo
                If primoCicloInfo = True Then
                    logFileUl.WriteLine("")
                    logFileUl.WriteLine("Info generali:")
                    logFileUl.WriteLine("")
                    primoCicloInfo = False
                End If

                If lineFileLog3 <> "" Then

                    logFileUl.WriteLine(lineFileLog3)
                Else
                    logFileUl.WriteLine("")
                End If
            Next lineFileLog3

        Catch
            arrLogFatalErrUpload.Add("Errore nella creazione del file di log Upload, possibile uso da un altro processo o percorso errato")
        Finally
            Try
                logFileUl.Close()
            Catch
                arrLogErrDownload.Add("Errore nella chiusura del file di log")
            End Try
        End Try

    End Function

    ''' <summary>
    ''' Same layout as createLogFileUpload, for download slot k, with the name taken from
    ''' varListDirDocDl(k - 1), which needs a trailing backslash for the same reason. Only the fatal
    ''' buffer is cleared here; DownloadZip clears the error and info buffers after the call.
    ''' </summary>
    Public Function createLogFileDownload(k, varListDirDocDl)
        Dim dataAnnoMese = Now.ToString("yyyy-MM")
        Dim dataProcedura = Now.ToString("dd_HH:mm:ss")
        Dim stringFileDownload As String = varListDirDocDl(k - 1)
        Dim numUpperSlash As Integer
        Dim finalString As String = "inizializzato"
        Dim dirName As String

        Do While (finalString <> "")
            dirName = finalString
            finalString = stringFileDownload.Substring(stringFileDownload.IndexOf("\") + 1)
            stringFileDownload = finalString
        Loop

        numUpperSlash = dirName.Length

        dirName = Left(dirName, numUpperSlash - 1)

        Dim nameLogFileDownload As String
        nameLogFileDownload = generalDirFolder & dirLog & "log_file_" & dirName & "_" & dataAnnoMese & ".txt"

        primoCicloInfo = True
        primoCicloError = True
        Try
            logFileDl = My.Computer.FileSystem.OpenTextFileWriter(nameLogFileDownload, True)
            If primoAvvio = True Then
                For Each line In arrLogGeneral
                    If line <> "" Then
                        logFileDl.WriteLine(line)
                    Else
                        logFileDl.WriteLine("")
                    End If
                Next
            End If

            Dim lineFileLog As Object

            Dim tipoErrore As String
            Dim num As Integer = 0
            For Each lineFileLog In arrLogErrDownload
                If primoCicloError = True Then
                    logFileDl.WriteLine("")
                    logFileDl.WriteLine("---------------------------------------------------------------------------------------------------------------------------------------------_")
                    logFileDl.WriteLine("")
                    logFileDl.WriteLine("Errori:")
                    logFileDl.WriteLine("")
                    primoCicloError = False
                End If
                If lineFileLog <> "" Then

                    tipoErrore = lineFileLog
                    logFileDl.WriteLine(tipoErrore)
                Else
                    logFileDl.WriteLine("")
                End If
            Next

            For Each lineFileLog In arrLogFatalErrDownload
                If lineFileLog <> "" Then
                    Dim tipoErrore2 As String
                    tipoErrore2 = lineFileLog
                    logFileDl.WriteLine(tipoErrore2)
                Else
                    logFileDl.WriteLine("")
                End If

            Next
            arrLogFatalErrDownload.Clear()

            For Each lineFileLog3 In arrLogDownloadInfo
                If primoCicloInfo = True Then
                    logFileDl.WriteLine("")
                    logFileDl.WriteLine("Info generali:")
                    logFileDl.WriteLine("")
                    primoCicloInfo = False
                End If

                If lineFileLog3 <> "" Then

                    logFileDl.WriteLine(lineFileLog3)
                Else
                    logFileDl.WriteLine("")
                End If
            Next
        Catch
            arrLogFatalErrDownload.Add("Errore nella creazione del file Download di log, possibile uso da un altro processo o percorso errato")
        Finally
            Try
                logFileDl.Close()
            Catch
                arrLogErrDownload.Add("Errore nella chiusura del file di log")
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Appends pending configuration errors and any fatal upload errors to
    ''' log_file_Config_&lt;yyyy-MM&gt;.txt and clears both lists. Whichever of this method and
    ''' createLogFileUpload runs first therefore takes the fatal lines.
    ''' </summary>
    Public Function createLogFileConfig()
        Dim dataAnnoMese = Now.ToString("yyyy-MM")
        Dim dataProcedura = Now.ToString("dd/MM/yyyy_HH:mm:ss")

        Dim nameLogFileConfig As String
        nameLogFileConfig = generalDirFolder & dirLog & "log_file_Config_" & dataAnnoMese & ".txt"

        primoCicloError = True
        primoCicloInfo = True

        Try
            logFileConf = My.Computer.FileSystem.OpenTextFileWriter(nameLogFileConfig, True)
            If primoAvvio = True Then
                For Each line In arrLogGeneral
                    If line <> "" Then
                        logFileConf.WriteLine(line)
                    Else
                        logFileConf.WriteLine("")
                    End If
                Next
            End If


            Dim lineFileLog As Object

            Dim tipoErrore As String
            Dim num As Integer = 0

            For Each lineFileLog In arrLogErrConfig

                If primoCicloError = True Then
                    logFileConf.WriteLine("")
                    logFileConf.WriteLine("---------------------------------------------------------------------------------------------------------------------------------------------_")
                    logFileConf.WriteLine("")
                    logFileConf.WriteLine("Errori:")
                    logFileConf.WriteLine("")
                    primoCicloError = False
                End If

                If lineFileLog <> "" Then

                    tipoErrore = lineFileLog
                    logFileConf.WriteLine(tipoErrore)

                Else
                    logFileConf.WriteLine("")
                End If
            Next
            arrLogErrConfig.Clear()

            For Each lineFileLog In arrLogFatalErrUpload
                If lineFileLog <> "" Then

                    Dim tipoErrore2 As String
                    tipoErrore2 = lineFileLog
                    logFileConf.WriteLine(tipoErrore2)
                Else
                    logFileConf.WriteLine("")
                End If
            Next
            arrLogFatalErrUpload.Clear()
        Catch
            arrLogFatalErrUpload.Add("Errore nella creazione del file di log Config, possibile uso da un altro processo o percorso errato")
        Finally
            Try
                logFileConf.Close()
            Catch
                arrLogErrDownload.Add("Errore nella chiusura del file di log")
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Sends an FTP DELE for ftpAddress &amp; sLine with the $utente and $password account; a
    ''' failure only queues a download error.
    ''' </summary>
    Public Function deleteFile(ByVal ftpAddress, ByVal sLine)
        Dim ftpUsername As String
        Dim ftpPassword As String

        ftpUsername = GetSettingItem(fileConfigPath, "$utente")
        ftpPassword = GetSettingItem(fileConfigPath, "$password")

        Try
            Dim ftpRequest As FtpWebRequest = System.Net.WebRequest.Create(ftpAddress & sLine)

            With ftpRequest
                .Credentials = New NetworkCredential(ftpUsername, ftpPassword)
                .Method = WebRequestMethods.Ftp.DeleteFile
                .Proxy = Nothing
            End With
            Dim response As FtpWebResponse = ftpRequest.GetResponse()
            response.Close()
            debugInfoLog("cancellazione file riuscita: " & ftpAddress & sLine, 9, levelLogConfig, "dl")
        Catch
            arrLogErrDownload.Add("ATTENZIONE, CANCELLAZIONE FILE NON RIUSCITA!: " & sLine)
        End Try
    End Function

    Public Function DownloadZip() As List(Of String)
        Dim i As Integer

        Dim ftpAddress As String
        Dim ftpUsername As String
        Dim ftpPassword As String
        Dim dirPath As String

        Dim fileList As List(Of String)


        For i = 1 To varListDirDocFtpDl.Count

            ftpAddress = "ftp://" & GetSettingItem(fileConfigPath, "$url") & "/" & varListDirDocFtpDl(i - 1)
            ftpUsername = GetSettingItem(fileConfigPath, "$utente")
            ftpPassword = GetSettingItem(fileConfigPath, "$password")

            dirPath = varListdirDocDl(i - 1)

            fileList = New List(Of String)

            Dim FtpRequest As FtpWebRequest = Nothing
            Dim response As FtpWebResponse = Nothing
            Dim directoryReader As StreamReader = Nothing
            Dim line As String = ""
            Dim isFile As Boolean = False
            Dim condition As Boolean = False
            Dim condConn As Boolean = False
            Dim dirExist = False

            Dim dirDownl As String
            Dim dirCheck As Object

            Try

                dirDownl = GetSettingItem(fileConfigPath, "$dirdocdl" & i)

                dirCheck = checkSharedFolder(dirDownl, getNomeUtenteCondivisa("Dl", i))

                If dirCheck Then

                    condConn = connectToSharedFolder(dirPath, i, "Dl")
                Else
                    arrLogErrConfig.Add("Attenzione cartella di rete download offline o inesistente: " & dirDownl)
                    dirExist = True

                End If

                If dirExist = False Then

                    FtpRequest = FtpWebRequest.Create(ftpAddress)
                    With FtpRequest
                        .Credentials = New NetworkCredential(ftpUsername, ftpPassword)
                        .Method = WebRequestMethods.Ftp.ListDirectory
                        .Proxy = Nothing
                    End With


                    Try
                        response = FtpRequest.GetResponse()
                    Catch
                        arrLogErrConfig.Add("Errore percorso FTP: " & ftpAddress)
                        condition = True
                    End Try


                    If condition = False Then
                        directoryReader = New StreamReader(response.GetResponseStream())

                        ' line starts as "" so the loop is entered. Each pass reads the next name,
                        ' and the loop ends after the pass in which ReadLine returns Nothing at
                        ' the end of the listing.
                        Do While line IsNot Nothing
                            Try
                                fileList.Add(line)

                                line = directoryReader.ReadLine()
                                Dim ext As String

                                ext = Path.GetExtension(ftpAddress & line)


                                If ext <> "" Then


                                    Dim myclient As New Net.WebClient
                                    myclient.Credentials = New NetworkCredential(ftpUsername, ftpPassword)
                                    myclient.Proxy = Nothing
                                    Try
                                        ' A name with a ".." step would lead out of the download folder: it is not written.
                                        If Array.IndexOf(line.Split("\"c, "/"c), "..") >= 0 Then Throw New IOException(line)
                                        Dim b() As Byte = myclient.DownloadData(ftpAddress & line)
                                        ' File.Create replaces any local file of the same name.
                                        Dim ms As FileStream = File.Create(dirPath & line)
                                        ms.Write(b, 0, b.Length)
                                        ms.Close()

                                        debugInfoLog("Download file " & ftpAddress & line & " completato con successo", 9, levelLogConfig, "dl")
                                        debugInfoLog("File inserito in: " & dirPath & line, 9, levelLogConfig, "dl")

                                        Console.WriteLine("" & Date.Now & " - " & "Download file " & ftpAddress & line & " completato con successo")

                                        successDownload = successDownload + 1
                                        isFile = True
                                        If unzip = "S" Then
                                            unzipDownload(line, dirPath)
                                        End If
                                    Catch ex As Exception
                                        isFile = False
                                        arrLogErrDownload.Add("ATTENZIONE, path file non valido: " & ftpAddress & line)
                                    End Try

                                    ' Only a file written locally is deleted on the server, so a
                                    ' failed download is tried again in the next pass.
                                    If isFile = True Then
                                        deleteFile(ftpAddress, line)
                                    End If
                                End If
                            Catch ex As Exception
                                arrLogErrDownload.Add("ATTENZIONE DOWNLOAD-CANCELLAZIONE non riuscita!: " & line & "  EX: " & ex.Message)
                            Finally
                                closeConnSharedFolder(condConn)
                            End Try
                            ' Pause of sleepDownloadFile milliseconds between listing entries.
                            Thread.Sleep(sleepDownloadFile)
                        Loop

                    End If

                End If


            Catch ex As Exception
                arrLogErrConfig.Add("ERRORE, CONTROLLARE I PARAMETRI DELLE TEXTBOX DOWNLOAD  EX: " & ex.Message)
            Finally


                If response IsNot Nothing Then
                    response.Close()
                    response = Nothing
                End If

                If directoryReader IsNot Nothing Then
                    directoryReader.Close()
                    directoryReader = Nothing
                End If
                If isFile = True Then
                    debugInfoLog("Download files completato!", 1, levelLogConfig, "dl")
                End If
                condition = False
            End Try

            fileList = Nothing

            If flagLog = "S" Then
                createLogFileDownload(i, varListdirDocDl)
                arrLogErrDownload.Clear()
                arrLogDownloadInfo.Clear()
            End If
        Next

    End Function

    ''' <summary>
    ''' Hides the console window when the argument ($avvioauto) is "S"; any other value leaves the
    ''' window shown.
    ''' </summary>
    Public Function hideConsole(ByVal hide)
        If hide = "S" Then
            Dim hWnd As IntPtr
            hWnd = GetConsoleWindow()
            ShowWindow(hWnd, SW_HIDE)
        End If
    End Function

    ''' <summary>
    ''' Extracts a downloaded archive into the folder it was saved in, overwriting files of the same
    ''' name, and then deletes the archive. Extraction runs only when the full path contains ".zip"
    ''' somewhere; otherwise the attempt is just logged. Any error, including the path check below,
    ''' is queued as a download error and leaves the archive in place. Entries extracted before the
    ''' error remain.
    ''' </summary>
    Public Function unzipDownload(ByVal nameFile, ByVal path)
        Try
            Dim zipPath As String = path & nameFile
            Dim extractPath As String = path
            If zipPath.Contains(".zip") = True Then

                Dim basePath As String = System.IO.Path.GetFullPath(extractPath)
                ' The trailing separator matters for the prefix test. With the base "C:\dl\", an
                ' entry that resolves to "C:\dl2\a.txt" fails StartsWith, whereas a bare "C:\dl"
                ' would let it through.
                If Not basePath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
                    basePath = basePath & System.IO.Path.DirectorySeparatorChar
                End If

                Using archive As ZipArchive = ZipFile.OpenRead(zipPath)

                    For Each entry As ZipArchiveEntry In archive.Entries
                        ' An entry such as "..\a.txt" resolves to the parent of the base folder,
                        ' and the IOException stops the extraction.
                        Dim destPath As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(basePath, entry.FullName))
                        If Not destPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
                            Throw New IOException("Percorso di estrazione non valido: " & entry.FullName)
                        End If
                        entry.ExtractToFile(destPath, True)
                    Next
                End Using
                debugInfoLog("Estrazione del pacchetto zip completata in " & path & nameFile, 1, levelLogConfig, "dl")
                File.Delete(path & nameFile)
            Else
                debugInfoLog("Estrazione del pacchetto zip fallita, estensione non '.zip': " & path & nameFile, 1, levelLogConfig, "dl")
            End If

        Catch ex As Exception
            arrLogErrDownload.Add("ERRORE nell'estrazione del pacchetto zip: " & path & nameFile & "  EX: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Copies &lt;dirPath&gt;&lt;zipName&gt; into &lt;dirPath&gt;old\, creating that folder if
    ''' needed and replacing a copy of the same name. An error is queued in arrLogErrDownload.
    ''' </summary>
    Public Function backupFileZip(ByVal zipName, ByVal dirPath)
        Dim newPath As String = ""
        Dim oldDirName As String = "old"
        Try
            If Not Directory.Exists(dirPath & oldDirName) = True Then
                System.IO.Directory.CreateDirectory(dirPath & oldDirName)
            End If

            newPath = dirPath & oldDirName & "\" & zipName

            System.IO.File.Copy(dirPath & zipName, newPath, True)
            debugInfoLog("Copiatura del pacchetto zip completata in " & oldDirName, 1, levelLogConfig, "ul")
        Catch
            arrLogErrDownload.Add("ERRORE,  nella copiatura del pacchetto: " & zipName & " in " & oldDirName)
        End Try
    End Function


    ''' <summary>
    ''' Reports whether the folder's host answers a ping. VB strings have no escapes, so "\\" here
    ''' means two backslashes, and only UNC paths get pinged; any other path returns True at once.
    ''' For "\\srv\share\dir", a trailing backslash is added, the first two characters are dropped,
    ''' and the text before the next backslash, "srv", is pinged. Errors such as an unresolvable
    ''' name are logged and return False.
    ''' </summary>
    Public Function checkSharedFolder(ByVal strPath, ByVal nomeUtente)

        Dim strServer
        Dim trovato
        Dim x As Integer

        Try
            If strPath.Contains("\\") Then
                Dim finalString As String


                If Right(strPath, 1) <> "\" Then
                    finalString = strPath & "\"
                Else
                    finalString = strPath
                End If

                x = finalString.Length
                strServer = (Right(finalString, x - 2))
                trovato = strServer.IndexOf("\")       'Prende il percorso fino alla prima backslash
                strServer = Left(strServer, trovato)
                If My.Computer.Network.Ping(strServer) Then         'Controllo funzionante, non tocccare
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If

        Catch ex As Exception
            arrLogErrConfig.Add("Errore nel test di connessione " & strPath & " ,  " & ex.Message)
            Console.ForegroundColor = ConsoleColor.Red
            Console.WriteLine(Date.Now & " - Errore nel test di connessione " & strPath & " ,  " & ex.Message)
            Console.ForegroundColor = ConsoleColor.DarkBlue
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Returns $nomeutentedl&lt;i&gt; for "DL" in any case and $nomeutenteul&lt;i&gt; for anything
    ''' else; an empty setting returns Nothing.
    ''' </summary>
    Public Function getNomeUtenteCondivisa(ByVal typePath, ByVal i)

        If UCase(typePath) = "DL" Then

            If GetSettingItem(fileConfigPath, "$nomeutentedl" & i) <> "" Then
                Return GetSettingItem(fileConfigPath, "$nomeutentedl" & i)
            Else
            End If
        Else
            If GetSettingItem(fileConfigPath, "$nomeutenteul" & i) <> "" Then
                Return GetSettingItem(fileConfigPath, "$nomeutenteul" & i)
            Else
            End If
        End If


    End Function

    ''' <summary>
    ''' Returns the password ($pwddl&lt;i&gt; or $pwdul&lt;i&gt;) only when the matching user name
    ''' is set; otherwise Nothing.
    ''' </summary>
    Public Function getPwdCondivisa(ByVal typePath, ByVal i)

        If UCase(typePath) = "DL" Then

            If GetSettingItem(fileConfigPath, "$nomeutentedl" & i) <> "" Then
                Return GetSettingItem(fileConfigPath, "$pwddl" & i)
            Else
            End If
        Else
            If GetSettingItem(fileConfigPath, "$nomeutenteul" & i) <> "" Then
                Return GetSettingItem(fileConfigPath, "$pwdul" & i)
            Else
            End If
        End If


    End Function

    ''' <summary>
    ''' With a user name configured, runs "net use" with that account and password in a hidden
    ''' window, waits for it to finish and returns True regardless of its exit code. Without a user
    ''' name, no command runs and Nothing is returned, which the callers' If tests treat as False. A
    ''' failure to start the process is logged and returns False.
    ''' </summary>
    Public Function connectToSharedFolder(ByVal strPath, ByVal i, ByVal typePath)
        Try
            Dim psi As New ProcessStartInfo()
            Dim strUsername = ""
            Dim strPassword = ""

            strUsername = getNomeUtenteCondivisa(typePath, i)
            strPassword = getPwdCondivisa(typePath, i)

            If strUsername <> "" Then
                Dim usr = strUsername
                Dim pwd = strPassword
                psi.FileName = "net"
                ' the admin share of the folder's host, e.g. \\srv\c$ for \\srv\share\dir
                psi.Arguments = "use ""\\" & Mid(strPath, 3).Split("\"c)(0) & "\c$"" /USER:""" & usr & """ """ & pwd & """"


                psi.WindowStyle = ProcessWindowStyle.Hidden
                psi.CreateNoWindow = True

                ' The shared proc field is reused on every call, so its StartInfo is replaced each
                ' time.
                proc.StartInfo = psi
                proc.Start()
                proc.WaitForExit()
                Return True
            End If
        Catch ex As Exception
            arrLogErrConfig.Add("Errore nel 'Start' di connessione " & strPath & " ,  " & ex.Message)
            Console.ForegroundColor = ConsoleColor.Red
            Console.WriteLine(Date.Now & " - Errore nel 'Start' di connessione " & strPath & " ,  " & ex.Message)
            Console.ForegroundColor = ConsoleColor.DarkBlue
            Return False
        End Try

    End Function

    ''' <summary>
    ''' When the flag is true, calls Close on the shared proc, which frees the Process component's
    ''' resources. A failure is logged to the config errors and the console.
    ''' </summary>
    Public Function closeConnSharedFolder(ByVal closeConnection)

        If closeConnection Then
            Try
                proc.Close()

            Catch ex As Exception
                arrLogErrConfig.Add("Errore chiusura connessione: " & ex.Message)
                Console.ForegroundColor = ConsoleColor.Red
                Console.WriteLine(Date.Now & " - Errore chiusura connessione: " & ex.Message)
                Console.ForegroundColor = ConsoleColor.DarkBlue
            End Try
        End If

    End Function

End Class
