' Collapses empty upload and download directory rows on the form and re-shows rows that hold text.
' checkTextBox builds each row's control names from a prefix and a row number from 1 to 5. It then
' visits the rows from 5 down to 1, judging each row only on its own text. Row 1 is always shown.
' Upload and download rows go through two parallel passes.
Partial Public Class MainForm
	Inherits System.Windows.Forms.Form

	Private Sub checkTextBox()
		Dim i As Integer = 1
		Dim numMaxDirDl As Integer
		Dim numMaxDir As Integer = 5
		numMaxDirDl = 5
		Dim listNomeDirUl As New List(Of Object)()
		Dim listNomeDirDl As New List(Of Object)()
		Dim listNomeDirFtpDl As New List(Of Object)()
		Dim listNomeTipoDoc As New List(Of Object)()
		Dim listNomeNomeUtenteUl As New List(Of Object)()
		Dim listNomeNomeUtenteDl As New List(Of Object)()
		Dim listNomePwdUl As New List(Of Object)()
		Dim listNomePwdDl As New List(Of Object)()

		' Names like dirDocUl1 to dirDocUl5 must match the Name of controls placed directly on the
		' form, because Me.Controls finds a control by that key.
		For i = 1 To numMaxDir
			listNomeDirUl.Add("dirDocUl" & i)
			listNomeTipoDoc.Add("tipoDoc" & i)
			listNomeNomeUtenteUl.Add("nomeUtenteUl" & i)
			listNomePwdUl.Add("pwdUl" & i)
		Next

		' Index numMaxDir - i runs 4, 3, 2, 1, 0, so rows are visited from dirDocUl5 down to
		' dirDocUl1.
		For i = 1 To numMaxDir
			' Row 1 is never hidden. For example, a visible dirDocUl3 with both its box and
			' tipoDoc3 empty is hidden, and its user name and password are cleared.
			If ((Not (i = numMaxDir)) And ((Me.Controls.Item(listNomeDirUl.Item(numMaxDir - i)).Visible = True) And (Me.Controls.Item(listNomeDirUl.Item(numMaxDir - i)).text = "")) And (Me.Controls.Item(listNomeTipoDoc.Item(numMaxDir - i)).text = "")) Then
				Me.Controls.Item(listNomeDirUl.Item(numMaxDir - i)).Visible = False
				Me.Controls.Item(listNomeTipoDoc.Item(numMaxDir - i)).Visible = False
				Me.Controls.Item(listNomeDirUl.Item(numMaxDir - i)).text = ""
				Me.Controls.Item(listNomeTipoDoc.Item(numMaxDir - i)).text = ""
				Me.Controls.Item(listNomeNomeUtenteUl.Item(numMaxDir - i)).Visible = False
				Me.Controls.Item(listNomePwdUl.Item(numMaxDir - i)).Visible = False
				Me.Controls.Item(listNomeNomeUtenteUl.Item(numMaxDir - i)).text = ""
				Me.Controls.Item(listNomePwdUl.Item(numMaxDir - i)).text = ""
			Else
				' A hidden row is shown again if its directory still holds text or it has a
				' document type. A hidden empty row stays hidden.
				If (i = numMaxDir) Or ((Me.Controls.Item(listNomeDirUl.Item(numMaxDir - i)).Visible = False) And (Me.Controls.Item(listNomeDirUl.Item(numMaxDir - i)).text <> "")) Or (Me.Controls.Item(listNomeTipoDoc.Item(numMaxDir - i)).text <> "") Then
					Me.Controls.Item(listNomeDirUl.Item(numMaxDir - i)).Visible = True
					Me.Controls.Item(listNomeTipoDoc.Item(numMaxDir - i)).Visible = True
					Me.Controls.Item(listNomeNomeUtenteUl.Item(numMaxDir - i)).Visible = True
					Me.Controls.Item(listNomePwdUl.Item(numMaxDir - i)).Visible = True
				End If
			End If
		Next

		' Download rows use the FTP directory box where upload rows use the document type.
		For i = 1 To numMaxDirDl
			listNomeDirDl.Add("dirDocDl" & i)
			listNomeDirFtpDl.Add("dirDocFtpDl" & i)
			listNomeNomeUtenteDl.Add("nomeUtenteDl" & i)
			listNomePwdDl.Add("pwdDl" & i)
		Next

		For i = 1 To numMaxDirDl
			If (Not (i = numMaxDirDl)) And (Me.Controls.Item(listNomeDirDl.Item(numMaxDirDl - i)).Visible = True) And (Me.Controls.Item(listNomeDirDl.Item(numMaxDirDl - i)).text = "") And (Me.Controls.Item(listNomeDirFtpDl.Item(numMaxDirDl - i)).text = "") Then
				Me.Controls.Item(listNomeDirDl.Item(numMaxDirDl - i)).Visible = False
				Me.Controls.Item(listNomeDirFtpDl.Item(numMaxDirDl - i)).Visible = False
				Me.Controls.Item(listNomeDirDl.Item(numMaxDirDl - i)).text = ""
				Me.Controls.Item(listNomeDirFtpDl.Item(numMaxDirDl - i)).text = ""
				Me.Controls.Item(listNomeNomeUtenteDl.Item(numMaxDirDl - i)).Visible = False
				Me.Controls.Item(listNomePwdDl.Item(numMaxDirDl - i)).Visible = False
				Me.Controls.Item(listNomeNomeUtenteDl.Item(numMaxDirDl - i)).text = ""
				Me.Controls.Item(listNomePwdDl.Item(numMaxDirDl - i)).text = ""
			Else
				' Row 1 is shown, as is any row with FTP text or with directory text while hidden,
				' together with its credentials.
				If (i = numMaxDirDl) Or (((Me.Controls.Item(listNomeDirDl.Item(numMaxDirDl - i)).Visible = False) And (Me.Controls.Item(listNomeDirDl.Item(numMaxDirDl - i)).text <> "")) Or (Me.Controls.Item(listNomeDirFtpDl.Item(numMaxDirDl - i)).text <> "")) Then
					Me.Controls.Item(listNomeDirDl.Item(numMaxDirDl - i)).Visible = True
					Me.Controls.Item(listNomeDirFtpDl.Item(numMaxDirDl - i)).Visible = True
					Me.Controls.Item(listNomeNomeUtenteDl.Item(numMaxDirDl - i)).Visible = True
					Me.Controls.Item(listNomePwdDl.Item(numMaxDirDl - i)).Visible = True
				End If
			End If
		Next
	End Sub
End Class
