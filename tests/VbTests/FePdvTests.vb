Imports System.IO.Compression
Imports System.Security.Cryptography
Imports fe_pdv

' fe_pdv (011): Motore.SubMotore run on one config file, as fe_pdv's Main runs it for a manual config.
Public Class FePdvTests
    Inherits WorkFolder

    Private Sub RunMotore(config As String)
        Dim motore As New Motore
        ' The config is given by file name only (config_<name>.php, as WriteConfig returns it),
        ' alongside the main folder.
        motore.SubMotore(config, mainDir, True)
    End Sub

    <Fact>
    Public Sub UploadSendsAZipWithTheFileAndItsSha256()
        Directory.CreateDirectory(mainDir & "invio")
        ' A fresh GUID makes the content unique, so the hash check below can only match this run's
        ' file.
        Dim content = "<FatturaElettronica>" & Guid.NewGuid().ToString() & "</FatturaElettronica>"
        File.WriteAllText(mainDir & "invio\IT01234567890_00001.xml", content)
        ' The server folder may already hold packages, so only the file that is new after the run
        ' is taken as the one sent.
        Dim before = Directory.GetFiles(FtpRoot & "send/fe")

        RunMotore(WriteConfig("ul", "$flagdownload = 'N';", "$numtextboxul = '1';", "$numtextboxdl = '0';",
                              "$dirdocul1 = 'C:\\fatt_elett\\invio';", "$tipodoc1 = 'FATTURA';"))

        Dim sent = Directory.GetFiles(FtpRoot & "send/fe").Except(before).Single()
        Assert.StartsWith("submission_pack_", Path.GetFileName(sent))
        Using zip = ZipFile.OpenRead(sent)
            ' The file was written as "IT01234567890_00001.xml" but is looked up in lower case, so
            ' the packed entry name is expected to be lower-cased.
            Dim entry = zip.GetEntry("it01234567890_00001.xml")
            Using r As New StreamReader(entry.Open())
                Assert.Equal(content, r.ReadToEnd())
            End Using
            Dim index = zip.Entries.Single(Function(e) e.Name.StartsWith("submission_index_"))
            Using r As New StreamReader(index.Open())
                ' The expected hash is the lowercase hex SHA-256 of the content's UTF-8 bytes,
                ' with the dashes from BitConverter removed.
                Dim hash = BitConverter.ToString(SHA256.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(content))).Replace("-", "").ToLower()
                Dim xml = r.ReadToEnd()
                Assert.Contains("<Value>" & hash & "</Value>", xml)
                ' The index lists the packed files but is not expected to list itself.
                Assert.DoesNotContain("<Path>" & index.Name, xml)
            End Using
        End Using
        ' The package is removed from the server so it does not pile up in the shared folder.
        File.Delete(sent)
        Assert.Empty(Directory.GetFiles(mainDir & "invio"))
    End Sub

    <Fact>
    Public Sub APackageWhoseUploadFailedIsSentAsItIsByTheNextRun()
        Directory.CreateDirectory(mainDir & "invio")
        File.WriteAllText(mainDir & "invio\IT01234567890_00002.xml", "<FatturaElettronica/>")
        Dim rows = {"$flagdownload = 'N';", "$numtextboxul = '1';", "$numtextboxdl = '0';", "$dirdocul1 = 'C:\\fatt_elett\\invio';", "$tipodoc1 = 'FATTURA';"}
        ' The wrong password makes the upload fail, leaving the built package behind in the upload
        ' folder.
        RunMotore(WriteConfig("refused", rows.Concat({"$password = 'sbagliata';"}).ToArray()))
        Dim left = Path.GetFileName(Directory.GetFiles(mainDir & "invio", "submission_pack_*.zip").Single())
        Dim before = Directory.GetFiles(FtpRoot & "send/fe")

        ' The second run uses the right password and, instead of building a new package, is
        ' expected to send the leftover one under its original name.
        RunMotore(WriteConfig("again", rows))

        Dim sent = Directory.GetFiles(FtpRoot & "send/fe").Except(before).Single()
        Assert.Equal(left, Path.GetFileName(sent))
        Using zip = ZipFile.OpenRead(sent)
            Assert.NotNull(zip.GetEntry("it01234567890_00002.xml"))
        End Using
        File.Delete(sent)
        Assert.Empty(Directory.GetFiles(mainDir & "invio"))
    End Sub

    <Fact>
    Public Sub DownloadFetchesUnzipsAndDeletesOnTheServer()
        Dim name = "esito_" & Guid.NewGuid().ToString("N")
        ' The result zip is placed on the server before the run, in the folder that dirdocftpdl1
        ' names.
        Using zip = ZipFile.Open(FtpRoot & "receive/fe/pdv_result/" & name & ".zip", ZipArchiveMode.Create)
            Using w As New StreamWriter(zip.CreateEntry(name & ".xml").Open())
                w.Write("<esito>ok</esito>")
            End Using
        End Using

        RunMotore(WriteConfig("dl", "$flagdownload = 'S';", "$unzip = 'S';", "$numtextboxul = '0';", "$numtextboxdl = '1';",
                              "$dirdocdl1 = 'C:\\fatt_elett\\esiti';", "$dirdocftpdl1 = 'receive/fe/pdv_result/';"))

        ' With unzip on, the entry is extracted into the local download folder, and both the local
        ' zip and the server copy are then gone.
        Assert.Equal("<esito>ok</esito>", File.ReadAllText(mainDir & "esiti/" & name & ".xml"))
        Assert.False(File.Exists(mainDir & "esiti/" & name & ".zip"))
        Assert.False(File.Exists(FtpRoot & "receive/fe/pdv_result/" & name & ".zip"))
    End Sub

    <Fact>
    Public Sub AFileOver4MBGoesToTheRejectFolderAndIsLogged()
        Directory.CreateDirectory(mainDir & "invio")
        ' A VB array bound is the last index, so New Byte(4000000) holds 4000001 bytes, which is
        ' the length checked after the move.
        File.WriteAllBytes(mainDir & "invio/grande.xml", New Byte(4000000) {})

        RunMotore(WriteConfig("big", "$flagdownload = 'N';", "$numtextboxul = '1';", "$numtextboxdl = '0';",
                              "$dirdocul1 = 'C:\\fatt_elett\\invio';", "$tipodoc1 = 'FATTURA';"))

        ' The oversized file is moved, unchanged, into rejectDir inside its own upload folder.
        Assert.Equal(4000001, New FileInfo(mainDir & "invio/rejectDir/grande.xml").Length)
        Assert.False(File.Exists(mainDir & "invio/grande.xml"))
        Assert.Contains("grande.xml e' maggiore di 4MB", File.ReadAllText(Directory.GetFiles(mainDir & "dirLog", "log_file_invio_*").Single()))
    End Sub

    <Fact>
    Public Sub AZipEntryOutsideTheFolderIsNotExtracted()
        Directory.CreateDirectory(mainDir & "esiti")
        Using zip = ZipFile.Open(mainDir & "esiti/slip.zip", ZipArchiveMode.Create)
            ' The entry name "../evil.txt" would land one level above the esiti folder if it were
            ' extracted as is.
            Using w As New StreamWriter(zip.CreateEntry("../evil.txt").Open())
                w.Write("x")
            End Using
        End Using

        ' unzipDownload is called directly with the zip's name and the folder, including its
        ' trailing separator.
        Call New Motore().unzipDownload("slip.zip", mainDir & "esiti\")

        Assert.False(File.Exists(mainDir & "evil.txt"))
        ' The zip is expected to stay in place when its entry is not extracted.
        Assert.True(File.Exists(mainDir & "esiti/slip.zip"))
    End Sub
End Class
