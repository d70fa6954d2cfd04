' Shows or hides one row of download fields, each made of four text boxes (directory, FTP
' directory, user name, password) whose names end in a row number from 1 to numTextBoxDl. When
' removeDl is true, a row is hidden and cleared; when it is false, the next row is revealed.
' Repeated calls grow or shrink the visible list one row at a time, and row 1 is never changed.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Public Sub addRemoveFieldDocDl(removeDl)

        Dim i As Integer = 1
        Dim nameDirDl As List(Of Object) = New List(Of Object)
        Dim nameFtpDirDl As List(Of Object) = New List(Of Object)
        Dim nameUtenteDl As List(Of Object) = New List(Of Object)
        Dim pwdDl As List(Of Object) = New List(Of Object)

        Try

            ' List index k holds the names for row k+1, so index 0 is row 1.
            For i = 1 To numTextBoxDl

                nameDirDl.Add("dirDocDl" & i)
                nameFtpDirDl.Add("dirDocFtpDl" & i)
                nameUtenteDl.Add("nomeUtenteDl" & i)
                pwdDl.Add("pwdDl" & i)

            Next

            For i = 1 To numTextBoxDl

                ' Scans backward from the last row (index numTextBoxDl - i) and hides the first
                ' visible row whose two directory boxes are empty. With numTextBoxDl = 3 it checks
                ' row 3, then row 2.
                If removeDl And Not (i = numTextBoxDl) And
                   (Me.Controls.Item(nameDirDl(numTextBoxDl - i)).Visible = True And
                    Me.Controls.Item(nameDirDl(numTextBoxDl - i)).text = "" And
                    Me.Controls.Item(nameFtpDirDl(numTextBoxDl - i)).Visible = True And
                    Me.Controls.Item(nameFtpDirDl(numTextBoxDl - i)).text = "") Then

                    Me.Controls.Item(nameDirDl(numTextBoxDl - i)).Visible = False
                    Me.Controls.Item(nameDirDl(numTextBoxDl - i)).text = ""
                    Me.Controls.Item(nameFtpDirDl(numTextBoxDl - i)).Visible = False
                    Me.Controls.Item(nameFtpDirDl(numTextBoxDl - i)).text = ""
                    Me.Controls.Item(nameUtenteDl(numTextBoxDl - i)).Visible = False
                    Me.Controls.Item(nameUtenteDl(numTextBoxDl - i)).text = ""
                    Me.Controls.Item(pwdDl(numTextBoxDl - i)).Visible = False
                    Me.Controls.Item(pwdDl(numTextBoxDl - i)).text = ""

                    Exit For

                End If

                ' Reveals the lowest hidden row from row 2 upward.
                If removeDl = False AndAlso i < numTextBoxDl AndAlso
                    Me.Controls.Item(nameDirDl(i)).Visible = False Then

                    Me.Controls.Item(nameDirDl(i)).Visible = True
                    Me.Controls.Item(nameFtpDirDl(i)).Visible = True
                    Me.Controls.Item(nameUtenteDl(i)).Visible = True
                    Me.Controls.Item(pwdDl(i)).Visible = True

                    Exit For

                End If

            Next

        Catch ex As Exception

            ' Any failure, such as a missing control name, is only logged, and changes already
            ' made are kept.
            Console.WriteLine("Errore nella creazione delle textBox ,  " & ex.Message)

        End Try

    End Sub

End Class
