' Declares a Windows Forms window: a form subclass that keeps a few plain string and Boolean
' values beside a long list of text boxes, combo boxes, check boxes, buttons and labels held as
' fields. The controls come in repeated groups, such as five numbered slots each for document
' type, upload directory, download directory, FTP download directory, user name and password.
' Dispose frees the component container before handing cleanup to the base form.
Partial Public Class MainForm
	Inherits System.Windows.Forms.Form
	
	Private fileConfigPath As String
	''' <summary>
	''' One statement declares all three names as String, and each starts as Nothing until assigned.
	''' </summary>
	Private ftpUser, ftpPassword, ftpAddress As String
	Private showIconFlag As Boolean
	Private release As String
	
	''' <summary>
	''' A field declared with Dim in a class is Private by default, so these fields are as hidden as
	''' those marked Private.
	''' </summary>
	Dim url As TextBox
	Dim label1 As Label
	Dim label2 As Label
	Dim label3 As Label
	Private label4 As Label
	Private label5 As Label
	Private utente As TextBox
	Private password As TextBox
	Private swNome As TextBox
	Private label50 As Label
	Private label7 As Label
	Private label51 As Label
	Dim swVer As TextBox
	Private label52 As Label
	Dim swProd As TextBox
	Private label47 As Label
	Dim azPiva As TextBox
	Private label46 As Label
	Dim azCofis As TextBox
	Private label12 As Label
	Private label45 As Label
	Dim azNome As TextBox
	Private label48 As Label
	Dim azEnv As TextBox
	Private label15 As Label
	Dim pdvNome As TextBox
	Private label16 As Label
	Dim pdvCofis As TextBox
	Private label17 As Label
	Private label18 As Label
	Dim pdvPiva As TextBox
	Private label44 As Label
	Dim vdvDesc As TextBox
	Private label20 As Label
	Dim vdvNome As TextBox
	Private label21 As Label
	Private label22 As Label
	Dim vdvId As TextBox
	Private label25 As Label
	Private label54 As Label
	Dim docFirmati As CheckBox
	Private saveButton As Button
	Private label56 As Label
	Private flagDownload As CheckBox
	Private label6 As Label
	Dim tipoDoc1 As TextBox
	Dim tipoDoc2 As TextBox
	Dim tipoDoc3 As TextBox
	Dim tipoDoc4 As TextBox
	Dim tipoDoc5 As TextBox
	Private label8 As Label
	Private label9 As Label
	Private label10 As Label
	''' <summary>
	''' These five fields pair by suffix with tipoDoc1 to tipoDoc5, so slot 3 here belongs with
	''' tipoDoc3.
	''' </summary>
	Dim dirDocUl1 As TextBox
	Dim dirDocUl2 As TextBox
	Dim dirDocUl3 As TextBox
	Dim dirDocUl4 As TextBox
	Dim dirDocUl5 As TextBox
	Private label11 As Label
	Dim dirDocDl1 As TextBox
	Dim dirDocDl2 As TextBox
	Dim dirDocDl3 As TextBox
	Dim dirDocDl4 As TextBox
	Dim dirDocDl5 As TextBox
	Private label13 As Label
	Dim buttonRemoveFieldDocUl As Button
	Dim buttonAddFieldDocUl As Button
	Dim dirDocFtpDl1 As TextBox
	Dim dirDocFtpDl2 As TextBox
	Dim dirDocFtpDl3 As TextBox
	Dim dirDocFtpDl4 As TextBox
	Dim dirDocFtpDl5 As TextBox
	''' <summary>
	''' This button pair sits beside the five download slots, just as the pair above sits beside the
	''' upload slots.
	''' </summary>
	Dim buttonRemoveFieldDocDl As Button
	Dim buttonAddFieldDocDl As Button
	Dim panel1 As Panel
	Private label19 As Label
	Dim levelLogConfig As ComboBox
	Private label23 As Label
	Dim info_listBox As ListBox
	Private label24 As Label
	Private label26 As Label
	Private label27 As Label
	Private label28 As Label
	Private label29 As Label
	Dim tipoPack As ComboBox
	Private label14 As Label
	Private label_loading As Label
	Dim comboBoxAziende As ComboBox
	Private label30 As Label
	Dim sleepTime As TextBox
	Private label31 As Label
	Private label32 As Label
	Dim avvioAutomatico As ComboBox
	Private label33 As Label
	Private label34 As Label
	Dim unzip As CheckBox
	Dim backupFile As CheckBox
	Private label35 As Label
	Private label36 As Label
	Private label37 As Label
	Private label38 As Label
	''' <summary>
	''' The Dl and Ul name and password fields also run 1 to 5, matching the numbered directory
	''' slots.
	''' </summary>
	Dim pwdDl5 As TextBox
	Dim pwdDl4 As TextBox
	Dim pwdDl3 As TextBox
	Dim pwdDl2 As TextBox
	Dim pwdDl1 As TextBox
	Dim nomeUtenteDl5 As TextBox
	Dim nomeUtenteDl4 As TextBox
	Dim nomeUtenteDl3 As TextBox
	Dim nomeUtenteDl2 As TextBox
	Dim nomeUtenteDl1 As TextBox
	Dim pwdUl5 As TextBox
	Dim pwdUl4 As TextBox
	Dim pwdUl3 As TextBox
	Dim pwdUl2 As TextBox
	Dim pwdUl1 As TextBox
	Dim nomeUtenteUl5 As TextBox
	Dim nomeUtenteUl4 As TextBox
	Dim nomeUtenteUl3 As TextBox
	Dim nomeUtenteUl2 As TextBox
	Dim nomeUtenteUl1 As TextBox
	
	''' <summary>
	''' This container holds components tied to the form so that Dispose can release them together.
	''' </summary>
	Private components As System.ComponentModel.IContainer
	
	''' <summary>
	''' Dispose delle risorse inizializzate.
	''' </summary>
	''' <param name="disposing">Valore true se componenti gestite dall'host sono da disporre</param>
	Protected Overrides Sub Dispose(disposing As Boolean)
		' When disposing is False the call comes from finalization, so managed objects are left
		' alone and only the base cleanup runs.
		If disposing Then
			' The container can still be Nothing if nothing was ever placed in it, and this check
			' avoids a null reference.
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		' This runs in both branches so the base Form can always release its window handle and
		' child controls.
		MyBase.Dispose(disposing)
	End Sub
	
End Class
