' Saves the form's settings as a PHP file named config_<env>.php under mainDir, one single-quoted
' variable per setting. Button2Click stores the FTP fields, runs two checks, then validates the
' sleep interval. It writes only while successSave is still true, either copying the loaded config
' to a new env name or reusing the target path. Free text passes through PhpLiteral. Upload and
' download rows are read from controls looked up by numbered names, and the previous
' $ultimaesecuzione is read before the file is overwritten so that it survives.
#Region " Imports "

Imports System.IO

#End Region

Partial Public Class MainForm
	Inherits Form
	
#Region " Controls Declaration "
	
#End Region
	
	#Region " Functions & Procedures "
	
	' rende il testo utilizzabile all'interno di una stringa PHP tra apici singoli
	Private Shared Function PhpLiteral(value As String) As String
		' A missing value becomes an empty PHP string ('').
		If value Is Nothing Then Return ""
		' Backslashes are doubled before quotes are escaped; the other order would double the
		' backslash added for a quote, ending the PHP string early. Example: a'b\ becomes a\'b\\.
		Return value.Replace("\", "\\").Replace("'", "\'")
	End Function
	
	' salvata la configurazione nel rispettivo file di configurazione config_<env>.php
	Sub Button2Click(sender As Object, e As EventArgs)
		Dim outputFile As StreamWriter
	
    	' Path of the config currently loaded; comparing it with the target decides between
    	' copying and rewriting in place.
    	Dim outputFileUl As String = fileConfigPath
    	
    	' These lists hold control names built per row, so row n sits at index n-1.
    	Dim dirTextBoxNameDl As New List(Of Object)
    	Dim dirTextBoxTextDl As New List(Of Object)
    	Dim dirTextBoxNameUl As New List(Of Object)
    	
    	Dim tipoDocTextBoxName1 As New List(Of Object)
    	
    	Dim nomeUtenteUlTextBoxName As New List(Of Object)
    	
    	Dim nomeUtenteDlTextBoxName As New List(Of Object)
    	
    	Dim pwdUlTextBoxName As New List(Of Object)
    	
    	Dim pwdDlTextBoxName As New List(Of Object)
    	
    	' i and j end up as the highest download/upload row that had data, or 0 if none did.
    	Dim i As Integer
    	Dim j As Integer
    	
    	' The shared FTP fields are updated even when the save is later rejected.
    	ftpUser = utente.Text
        ftpPassword = password.Text
        ftpAddress = "ftp://" + url.Text
        
    	' Hidden again at the end of both the success and the error branch.
    	label_loading.Visible = True
        
    	checkExistenceDir()
        checkObligatoryDate()
        
        'controlla che il periodo di sleep non sia inferiore ai 30 minuti
    	If Not IsNumeric(sleepTime.Text) Then
    		info_listBox.Items.Add("Errore, il campo 'Intervallo (delay) invio/ricezione (Min)' deve essere un numero >= 30.")
    		successSave = false
    	ElseIf IsNumeric(sleepTime.Text) AndAlso (CDbl(sleepTime.Text) < 30 Or sleepTime.Text.Contains(",") Or sleepTime.Text.Contains(".") ) Then
    		info_listBox.Items.Add("Errore, il campo 'Intervallo (delay) invio/ricezione (Min)' deve essere un numero >= 30.")
    		successSave = false
    	End If
    	
    	If successSave Then
    		Dim nomeAziendaNew = "config_"+azEnv.Text
    	
	    	' A different env name creates a new file from the loaded one and selects it in the
	    	' combo box.
	    	If outputFileUl <> mainDir+"config_"+azEnv.Text+".php" And outputFileUl IsNot Nothing Then
	    		
	    		FileCopy(outputFileUl, mainDir+"config_"+azEnv.Text+".php")
	    		outputFileUl = mainDir+"config_"+azEnv.Text+".php"
            
	    		comboBoxAziende.Items.Add(nomeAziendaNew)
	    		comboBoxAziende.Text = nomeAziendaNew
	    	
	    	Else
	    		outputFileUl = mainDir+"config_"+azEnv.Text+".php"
	    	
	    	End If
	    	
	    	' fe_pdv needs $ultimaesecuzione, as the last line: the last run is kept, a new file gets the save time
	    	Dim ultimaEsecuzione As String = GetSettingItem(outputFileUl, "$ultimaesecuzione")
	    	' No stored value (a new file) falls back to the save time.
	    	If ultimaEsecuzione = "" Then ultimaEsecuzione = CStr(DateTime.Now)
	    	' Opening the writer truncates the file, which is why the old value was read first.
	    	outputFile = New StreamWriter(outputFileUl)
	    	
	    	outputFile.WriteLine("<?php")
            outputFile.WriteLine("$url            = '"+PhpLiteral(url.Text)+"';")
            outputFile.WriteLine("$utente         = '"+PhpLiteral(utente.Text)+"';")
            outputFile.WriteLine("$password       = '"+PhpLiteral(password.Text)+"';")
            
            outputFile.WriteLine("$pdvprodnome    = '"+PhpLiteral(pdvNome.Text)+"';")
            outputFile.WriteLine("$pdvprodcofis   = '"+PhpLiteral(pdvCofis.Text)+"';")
            outputFile.WriteLine("$pdvprodpiva    = '"+PhpLiteral(pdvPiva.Text)+"';")
            
            outputFile.WriteLine("$vdvid          = '"+PhpLiteral(vdvId.Text)+"';")
            outputFile.WriteLine("$vdvnome        = '"+PhpLiteral(vdvNome.Text)+"';")
            outputFile.WriteLine("$vdvdesc        = '"+PhpLiteral(vdvDesc.Text)+"';")
            
            outputFile.WriteLine("$aznome         = '"+PhpLiteral(azNome.Text)+"';")
            outputFile.WriteLine("$azcofis        = '"+PhpLiteral(azCofis.Text)+"';")
            outputFile.WriteLine("$azpiva         = '"+PhpLiteral(azPiva.Text)+"';")
            outputFile.WriteLine("$azenv          = '"+PhpLiteral(azEnv.Text)+"';")
            
            outputFile.WriteLine("$swnome         = '"+PhpLiteral(swNome.Text)+"';")
            outputFile.WriteLine("$swver          = '"+PhpLiteral(swVer.Text)+"';")
            outputFile.WriteLine("$swprod         = '"+PhpLiteral(swProd.Text)+"';")
            
            ' Checkboxes are stored as 'S' or 'N'.
            If docFirmati.Checked = True Then
	        	outputFile.WriteLine("$docfirmati     = '"+"S"+"';")
	        Else
	        	outputFile.WriteLine("$docfirmati     = '"+"N"+"';")
	        End If
            
	        If flagDownload.Checked = True Then
	        	outputFile.WriteLine("$flagdownload   = '"+"S"+"';")
	        Else
	        	outputFile.WriteLine("$flagdownload   = '"+"N"+"';")
	        End If
	        
	        If unzip.Checked = True Then
	        	outputFile.WriteLine("$unzip          = '"+"S"+"';")
	        Else
	        	outputFile.WriteLine("$unzip          = '"+"N"+"';")
	        End If
	        
	        If backupFile.Checked = True Then
	        	outputFile.WriteLine("$backupfile     = '"+"S"+"';")
	        Else
	        	outputFile.WriteLine("$backupfile     = '"+"N"+"';")
	        End If
	        
	        outputFile.WriteLine("$tipopack" & vbTab & vbTab & "= '"+PhpLiteral(tipoPack.Text)+"';")
	        
	        'scrivo Milliseconds che è l'equivalente del valore in Minuti
            outputFile.WriteLine("$sleeptime      = '"+CStr(CDbl(sleepTime.Text)*60000)+"';")
            outputFile.WriteLine("$levellogconfig = '"+PhpLiteral(levelLogConfig.Text)+"';")
            
            'avvio automatico PDV
    		Dim eachLine As String
    		' Reads fileConfig, not the PHP output. The first matching line decides, and if
    		' neither line appears no $avvioauto is written.
    		For Each eachLine In System.IO.File.ReadLines(fileConfig)
            	Select Case eachLine
					Case "Avvio automatico: true"
						' With "true", 'S' is written only when the combo shows "DEFAULT";
						' otherwise the variable is omitted.
						If avvioAutomatico.Text = "DEFAULT" Then
							outputFile.WriteLine("$avvioauto      = '"+ "S" +"';")
						End If
						Exit For
					Case "Avvio automatico: false"
						outputFile.WriteLine("$avvioauto      = '"+ "N" +"';")
						Exit For
				End Select
		    Next
		    
		    Dim intTextBoxUl As Integer
	    	' Row n's controls are found by name, e.g. "dirDocUl3" and "tipoDoc3".
	    	For intTextBoxUl = 1 To numTextBoxUl
			'::: GESTIONE DOC ::: 
				' salvo nella lista il nome del TextBox il cui Text andrà scritto nel file config..
				dirTextBoxNameUl.Add("dirDocUl" + intTextBoxUl.ToString)
				tipoDocTextBoxName1.Add("tipoDoc" + intTextBoxUl.ToString)
				
				nomeUtenteUlTextBoxName.Add("nomeUtenteUl" + intTextBoxUl.ToString)
				pwdUlTextBoxName.Add("pwdUl" + intTextBoxUl.ToString)
				
				' .. solo se il corrispondente valore dell'utente è diverso 
				If Me.Controls.Item(dirTextBoxNameUl(intTextBoxUl-1)).text <> "" Or Me.Controls.Item(tipoDocTextBoxName1(intTextBoxUl-1)).text <> "" Then
					' nonché per la directory..
	    			outputFile.WriteLine("$dirdocul"+intTextBoxUl.ToString+"      = '" + PhpLiteral(Me.Controls.Item(dirTextBoxNameUl(intTextBoxUl-1)).text) + "';")
	    			' e per il tipoDoc
	    			outputFile.WriteLine("$tipodoc"+intTextBoxUl.ToString+"       = '" + PhpLiteral(Me.Controls.Item(tipoDocTextBoxName1(intTextBoxUl-1)).text) + "';")
	    			
	    			' Records the last filled row, not a count: rows 1 and 3 filled give j = 3.
	    			j = intTextBoxUl
	    		End If
	    		
	    		' verifico poi se è stato compilato il campo "UTENTE" altrimenti non lo scrivo nel file config..
	    		If Me.Controls.Item(nomeUtenteUlTextBoxName(intTextBoxUl-1)).text <> "" Then
	    			outputFile.WriteLine("$nomeutenteul"+intTextBoxUl.ToString+"  = '" + PhpLiteral(Me.Controls.Item(nomeUtenteUlTextBoxName(intTextBoxUl-1)).text) + "';")
	    		End If
				
				' e per ultimo ma non meno importanti la password
				If Me.Controls.Item(pwdUlTextBoxName(intTextBoxUl-1)).text <> "" Then
	    			outputFile.WriteLine("$pwdul"+intTextBoxUl.ToString+"         = '" + PhpLiteral(Me.Controls.Item(pwdUlTextBoxName(intTextBoxUl-1)).text) + "';")
				End If
				
	        Next
	        
	        Dim intTextBoxDl As Integer
	    	For intTextBoxDl = 1 To numTextBoxDl
			'::: GESTIONE DOC ::: 
				' salvo nella lista il nome del TextBox il cui Text andrà scritto nel file config..
				dirTextBoxNameDl.Add("dirDocDl" + intTextBoxDl.ToString)
				dirTextBoxTextDl.Add("dirDocFtpDl" + intTextBoxDl.ToString)
				
				nomeUtenteDlTextBoxName.Add("nomeUtenteDl" + intTextBoxDl.ToString)
				pwdDlTextBoxName.Add("pwdDl" + intTextBoxDl.ToString)
				
				' .. solo se il corrispondente valore dell'utente è diverso 
				If Me.Controls.Item(dirTextBoxNameDl(intTextBoxDl-1)).text <> "" Or Me.Controls.Item(dirTextBoxTextDl(intTextBoxDl-1)).text <> "" Then
					' nonché per la directory..
	    			outputFile.WriteLine("$dirdocdl"+intTextBoxDl.ToString+"      = '" + PhpLiteral(Me.Controls.Item(dirTextBoxNameDl(intTextBoxDl-1)).text) + "';")
	    			outputFile.WriteLine("$dirdocftpdl"+intTextBoxDl.ToString+"   = '" + PhpLiteral(Me.Controls.Item(dirTextBoxTextDl(intTextBoxDl-1)).text) + "';")
	    			
	    			' Same rule as j: the highest filled download row.
	    			i = intTextBoxDl
	    		End If
	    		
	    		' verifico poi se è stato compilato il campo "UTENTE" altrimenti non lo scrivo nel file config..
	    		If Me.Controls.Item(nomeUtenteDlTextBoxName(intTextBoxDl-1)).text <> "" Then
	    			outputFile.WriteLine("$nomeutentedl"+intTextBoxDl.ToString+"  = '" + PhpLiteral(Me.Controls.Item(nomeUtenteDlTextBoxName(intTextBoxDl-1)).text) + "';")
	    		End If
				
				' e per ultimo ma non meno importanti la password
				If Me.Controls.Item(pwdDlTextBoxName(intTextBoxDl-1)).text <> "" Then
	    			outputFile.WriteLine("$pwddl"+intTextBoxDl.ToString+"         = '" + PhpLiteral(Me.Controls.Item(pwdDlTextBoxName(intTextBoxDl-1)).text) + "';")
				End If
				
	        Next
	        
		' The upper row indexes are saved so that rows up to these numbers can be found again.
		outputFile.WriteLine("$numtextboxul   = '" + j.ToString + "';")
		outputFile.WriteLine("$numtextboxdl   = '" + i.ToString + "';")
		outputFile.WriteLine("$versione       = '" + PhpLiteral(release) + "';")
		' Kept as the final line, as the note above $ultimaesecuzione requires.
		outputFile.WriteLine("$ultimaesecuzione    = '" + ultimaEsecuzione + "';")
		' Closing flushes the buffered lines to disk.
		outputFile.Close()
		
		info_listBox.Items.Add("Dati Salvati con successo!")
		
		Else
			' The blank item separates the error marker from earlier messages.
			info_listBox.Items.Add("")
			info_listBox.Items.Add("ERRORE SALVATAGGIO")
		End If
		
		label_loading.Visible = False
	End Sub
    
#End Region

End Class
