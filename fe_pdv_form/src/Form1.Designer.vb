Partial Class Form1
    Inherits System.Windows.Forms.Form
    
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.button1 = New System.Windows.Forms.Button()
        Me.label1 = New System.Windows.Forms.Label()
        Me.errorLabel = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.listBox1 = New System.Windows.Forms.ListBox()
        Me.buttonStart = New System.Windows.Forms.Button()
        Me.labelRefresh = New System.Windows.Forms.Label()
        Me.buttoRefresh = New System.Windows.Forms.Button()
        Me.buttonCloseApp = New System.Windows.Forms.Button()
        Me.checkBoxHideForm = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout
        '
        'button1
        '
        Me.button1.Location = New System.Drawing.Point(511, 477)
        Me.button1.Name = "button1"
        Me.button1.Size = New System.Drawing.Size(195, 44)
        Me.button1.TabIndex = 0
        Me.button1.Text = "Nascondi finestra"
        Me.button1.UseVisualStyleBackColor = true
        AddHandler Me.button1.Click, AddressOf Me.Button1Click
        '
        'label1
        '
        Me.label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.label1.Location = New System.Drawing.Point(22, 395)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(90, 23)
        Me.label1.TabIndex = 2
        Me.label1.Text = "Ultimo errore:"
        '
        'errorLabel
        '
        Me.errorLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.errorLabel.Location = New System.Drawing.Point(131, 395)
        Me.errorLabel.Name = "errorLabel"
        Me.errorLabel.Size = New System.Drawing.Size(705, 46)
        Me.errorLabel.TabIndex = 3
        '
        'label2
        '
        Me.label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.label2.Location = New System.Drawing.Point(22, 21)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(181, 23)
        Me.label2.TabIndex = 4
        Me.label2.Text = "Dettaglio eventuali errori"
        '
        'listBox1
        '
        Me.listBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.listBox1.FormattingEnabled = true
        Me.listBox1.HorizontalScrollbar = true
        Me.listBox1.ItemHeight = 16
        Me.listBox1.Location = New System.Drawing.Point(22, 47)
        Me.listBox1.Name = "listBox1"
        Me.listBox1.Size = New System.Drawing.Size(824, 324)
        Me.listBox1.TabIndex = 1
        '
        'buttonStart
        '
        Me.buttonStart.Location = New System.Drawing.Point(22, 479)
        Me.buttonStart.Name = "buttonStart"
        Me.buttonStart.Size = New System.Drawing.Size(195, 44)
        Me.buttonStart.TabIndex = 5
        Me.buttonStart.Text = "Avvia invia / ricevi"
        Me.buttonStart.UseVisualStyleBackColor = true
        AddHandler Me.buttonStart.Click, AddressOf Me.ButtonStartClick
        '
        'labelRefresh
        '
        Me.labelRefresh.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.labelRefresh.Location = New System.Drawing.Point(363, 491)
        Me.labelRefresh.Name = "labelRefresh"
        Me.labelRefresh.Size = New System.Drawing.Size(141, 32)
        Me.labelRefresh.TabIndex = 6
        '
        'buttoRefresh
        '
        Me.buttoRefresh.Location = New System.Drawing.Point(223, 479)
        Me.buttoRefresh.Name = "buttoRefresh"
        Me.buttoRefresh.Size = New System.Drawing.Size(134, 44)
        Me.buttoRefresh.TabIndex = 7
        Me.buttoRefresh.Text = "Visualizza dettaglio errori"
        Me.buttoRefresh.UseVisualStyleBackColor = true
        AddHandler Me.buttoRefresh.Click, AddressOf Me.ButtoRefreshClick
        '
        'buttonCloseApp
        '
        Me.buttonCloseApp.Location = New System.Drawing.Point(712, 477)
        Me.buttonCloseApp.Name = "buttonCloseApp"
        Me.buttonCloseApp.Size = New System.Drawing.Size(134, 44)
        Me.buttonCloseApp.TabIndex = 8
        Me.buttonCloseApp.Text = "Chiudi applicazione"
        Me.buttonCloseApp.UseVisualStyleBackColor = true
        AddHandler Me.buttonCloseApp.Click, AddressOf Me.ButtonCloseAppClick
        '
        'checkBoxHideForm
        '
        Me.checkBoxHideForm.Location = New System.Drawing.Point(23, 444)
        Me.checkBoxHideForm.Name = "checkBoxHideForm"
        Me.checkBoxHideForm.Size = New System.Drawing.Size(162, 24)
        Me.checkBoxHideForm.TabIndex = 10
        Me.checkBoxHideForm.Text = "Disabilita notifiche in futuro"
        Me.checkBoxHideForm.UseVisualStyleBackColor = true
        AddHandler Me.checkBoxHideForm.CheckedChanged, AddressOf Me.CheckBoxHideFormCheckedChanged
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(870, 538)
        Me.ControlBox = false
        Me.Controls.Add(Me.checkBoxHideForm)
        Me.Controls.Add(Me.buttonCloseApp)
        Me.Controls.Add(Me.buttoRefresh)
        Me.Controls.Add(Me.labelRefresh)
        Me.Controls.Add(Me.buttonStart)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.errorLabel)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.listBox1)
        Me.Controls.Add(Me.button1)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "fe_pdv - In / Out"
        Me.ResumeLayout(false)
    End Sub
    Private button1 As System.Windows.Forms.Button
    Private label1 As System.Windows.Forms.Label
    Private errorLabel As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private listBox1 As System.Windows.Forms.ListBox
    Private buttonStart As System.Windows.Forms.Button
    Private labelRefresh As System.Windows.Forms.Label
    Private buttoRefresh As System.Windows.Forms.Button
    Private buttonCloseApp As System.Windows.Forms.Button
    Private checkBoxHideForm As System.Windows.Forms.CheckBox
End Class
