' Each test runs in its own working folder holding C:/fatt_elett/, the folder the three programs use
' (see README); the FTP server is the one .ci/start-ftp.sh starts on 127.0.0.1:2121.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public MustInherit Class WorkFolder
    Implements IDisposable

    Public Const FtpRoot As String = "/tmp/fe_pdv_ftp/root/"
    Private ReadOnly previous As String = Environment.CurrentDirectory
    Protected ReadOnly work As String = Path.Combine(Path.GetTempPath(), "vbtests_" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly mainDir As String

    Protected Sub New()
        Directory.CreateDirectory(Path.Combine(work, "C:", "fatt_elett"))
        Environment.CurrentDirectory = work
        mainDir = Path.Combine(work, "C:\fatt_elett\")
    End Sub

    ' A config_<name>.php as config_fe_pdv writes it, for the FTP server on loopback.
    Protected Function WriteConfig(name As String, ParamArray lines() As String) As String
        File.WriteAllLines(mainDir & "config_" & name & ".php", {"<?php", "$url = '127.0.0.1:2121';", "$utente = 'fepdv';",
            "$password = 'fepdv';", "$avvioauto = 'N';", "$sleeptime = '1800000';", "$levellogconfig = '9';", "$tipopack = 'sdi';"}.Concat(lines))
        Return "config_" & name & ".php"
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = previous
        Directory.Delete(work, True)
    End Sub
End Class
