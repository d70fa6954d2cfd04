' Runs an endless polling loop over the config_*.php files in one folder and hands each file to a
' Motore instance, either on a timer or once before the program stops. Main picks each file and
' loads three of its settings into module fields. It then calls automatico or manuale, which read
' those same fields instead of taking arguments. After an automatic run, scriviUltimaEsecuzione
' rewrites the file's last-run entry so the next pass can measure the elapsed time. When another
' copy of the program is already running, this one only shows a warning and exits.
Imports System.IO
Imports System.Threading

Module fe_pdv

    ' Under Mono on Linux "C:\..." is a relative path: it is anchored on the working folder, as
    ' MONO_IOMAP already does when it opens a file, so that listing and Exists find the same files.
    Private mainDirFolder As String = IO.Path.Combine(Environment.CurrentDirectory, "C:\fatt_elett\")
    Dim avvioAuto, file_config_azienda As String
    ''' <summary>
    ''' Declared without a type, so its members are bound at run time; Main replaces it for every
    ''' config file before automatico or manuale use it.
    ''' </summary>
    Dim classMotore
    ''' <summary>
    ''' Shared by all config files: it is cleared after the first automatic run, so only that first
    ''' automatic file skips its timer check, and manuale passes it on without clearing it.
    ''' </summary>
    Private primoAvvio As Boolean = True
    Private ultimaEsecuzione As DateTime
    Private sleepTime As Integer
    Private numCiclo As Integer = 1

    Public Sub Main()

        Try

            '------------- Configurazioni Console -------------
            Console.Title = "Console fe_pdv"
            Console.ForegroundColor = System.ConsoleColor.DarkBlue
            Console.BackgroundColor = System.ConsoleColor.White
            Console.CursorVisible = False
            Console.Clear()

            '--------- Carico Directory ---------
            Dim DirectorySource As New IO.DirectoryInfo(mainDirFolder)

            Dim elaborazioneTerminata As Boolean = False

            ' The count includes this process, so a value above one means another copy is already
            ' running.
            If (System.Diagnostics.Process.GetProcessesByName("fe_pdv").Length > 1) Then

                classMotore = New Motore

                classMotore.hideConsole("S")
                MsgBox("ATTENZIONE, programma fe_pdv gia' in esecuzione", MsgBoxStyle.Exclamation, Nothing)

                Exit Sub

            End If

            Console.WriteLine("Start program: fe_pdv")

            ' The loop ends only through the manual case below or an exception.
            While (1)

                '--------- Eseguo ciclo su tutti i file config che trovo ---------
                For Each Item As System.IO.FileInfo In DirectorySource.GetFiles

                    file_config_azienda = Item.Name
                    ' Both tests are substring checks, so a name such as old_config_a.php.bak also
                    ' matches.
                    If (file_config_azienda.Contains("config_")) And (file_config_azienda.Contains(".php")) Then

                        '-------- Inizializzo la main class --------
                        classMotore = New Motore

                        avvioAuto = classMotore.GetSettingItem(mainDirFolder & file_config_azienda, "$avvioauto")
                        ' The setting is in milliseconds and becomes minutes, e.g. 600000 gives
                        ' 10.
                        sleepTime = classMotore.GetSettingItem(mainDirFolder & file_config_azienda, "$sleeptime") / 60000
                        ultimaEsecuzione = classMotore.GetSettingItem(mainDirFolder & file_config_azienda, "$ultimaesecuzione")

                        Select Case avvioAuto

                            Case "S"
                                automatico()

                            Case "N"
                                ' Once any manual file has run, the flag stays True, so the
                                ' program ends after the current pass, including any automatic
                                ' files still in it.
                                elaborazioneTerminata = manuale()

                        End Select

                    End If

                Next

                '--------- Controllo che tutte le configurazioni siano su manuale ---------
                If (elaborazioneTerminata) Then

                    Console.ForegroundColor = ConsoleColor.DarkGreen
                    Console.WriteLine("Premi un tasto per continuare. . .")
                    Console.ReadKey(True)
                    Exit Sub

                End If

            End While


        Catch ex As Exception

            MsgBox("ERRORE FATALE NELL'INIZIALIZZAZIONE DEL PROGRAMMA fe_pdv,  " & ex.Message, MsgBoxStyle.Critical, Nothing)

        End Try


    End Sub


    ''' <summary>
    ''' Runs the engine once for the current file and always returns True, which makes Main stop
    ''' after this pass.
    ''' </summary>
    Public Function manuale()

        Console.WriteLine("")
        Console.WriteLine(Date.Now & " - Elaborazione: " & file_config_azienda)
        classMotore.SubMotore(file_config_azienda, mainDirFolder, primoAvvio)

        Console.WriteLine("")

        Return True

    End Function


    Public Function automatico()

        '--------- Inizializzo variabili ---------
        Dim dataAttuale As Date
        Dim ultimaElaborazione As Long

        dataAttuale = DateTime.Now
        ' DateDiff counts minute boundaries crossed, so 10:59:50 to 11:00:05 already counts as 1.
        ultimaElaborazione = DateDiff(DateInterval.Minute, ultimaEsecuzione, dataAttuale)

        '--------- Controllo se il tempo e' giusto o e' il primo avvio ---------
        If (ultimaElaborazione >= sleepTime) Or (primoAvvio) Then

            classMotore.SubMotore(file_config_azienda, mainDirFolder, primoAvvio)
            scriviUltimaEsecuzione()
            primoAvvio = False

        Else

            ' Each file that is not due yet adds a 10-second pause to the pass.
            Threading.Thread.Sleep(10000)

        End If

    End Function

    ''' <summary>
    ''' Rewrites the whole file without the old entry and then appends a fresh one, so the entry
    ''' always ends up as the file's last line.
    ''' </summary>
    Public Function scriviUltimaEsecuzione()

        '--------- Carico file config ---------
        Dim elementi As New List(Of String)(System.IO.File.ReadAllLines(mainDirFolder & file_config_azienda))

        '--------- Elimino ultima esecuzione ---------
        If (classMotore.GetSettingItem(mainDirFolder & file_config_azienda, "$ultimaesecuzione") <> "") Then

            ' Drops the line that holds the $ultimaesecuzione entry, wherever it is.
            Dim indiceUltima As Integer = elementi.FindIndex(Function(riga) riga.TrimStart().StartsWith("$ultimaesecuzione"))
            ' Only the first matching line is removed.
            If (indiceUltima >= 0) Then elementi.RemoveAt(indiceUltima)

        End If

        '--------- Riscrivo tutto il file ---------
        System.IO.File.WriteAllLines(mainDirFolder & file_config_azienda, elementi.ToArray())

        '--------- Aggiungo ultima esecuzione ---------
        Dim file As System.IO.StreamWriter
        file = New System.IO.StreamWriter(mainDirFolder & file_config_azienda, True)

        ' The time is written in the current culture's default format, the same form Main converts
        ' back into a Date when it reads this setting.
        file.WriteLine("$ultimaesecuzione    = '" & DateTime.Now & "';")
        file.Close()

    End Function


End Module
