<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDataudtraekOversigt
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDataudtraekOversigt))
        Me.cmdLuk = New System.Windows.Forms.Button()
        Me.cmdHentUdtraek = New System.Windows.Forms.Button()
        Me.grpDataudtraekParametre = New System.Windows.Forms.GroupBox()
        Me.grpExcel = New System.Windows.Forms.GroupBox()
        Me.rdbExcelImporterDataINytArk = New System.Windows.Forms.RadioButton()
        Me.rdbExcelImporterDataIAktivArk = New System.Windows.Forms.RadioButton()
        Me.txtNytArkNavn = New System.Windows.Forms.TextBox()
        Me.treeDataudtraek = New System.Windows.Forms.TreeView()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtExcelUdskiftDatoerFoerSkaeringsdato = New System.Windows.Forms.TextBox()
        Me.lblExcelUdskiftDatoerFoerSkaeringsdato = New System.Windows.Forms.Label()
        Me.grpExcel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdLuk
        '
        Me.cmdLuk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLuk.Location = New System.Drawing.Point(614, 492)
        Me.cmdLuk.Name = "cmdLuk"
        Me.cmdLuk.Size = New System.Drawing.Size(75, 23)
        Me.cmdLuk.TabIndex = 4
        Me.cmdLuk.Text = "&Luk"
        Me.cmdLuk.UseVisualStyleBackColor = True
        '
        'cmdHentUdtraek
        '
        Me.cmdHentUdtraek.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdHentUdtraek.Enabled = False
        Me.cmdHentUdtraek.Location = New System.Drawing.Point(12, 492)
        Me.cmdHentUdtraek.Name = "cmdHentUdtraek"
        Me.cmdHentUdtraek.Size = New System.Drawing.Size(89, 23)
        Me.cmdHentUdtraek.TabIndex = 3
        Me.cmdHentUdtraek.Text = "&Hent udtræk"
        Me.cmdHentUdtraek.UseVisualStyleBackColor = True
        '
        'grpDataudtraekParametre
        '
        Me.grpDataudtraekParametre.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpDataudtraekParametre.Location = New System.Drawing.Point(325, 12)
        Me.grpDataudtraekParametre.Name = "grpDataudtraekParametre"
        Me.grpDataudtraekParametre.Size = New System.Drawing.Size(364, 303)
        Me.grpDataudtraekParametre.TabIndex = 1
        Me.grpDataudtraekParametre.TabStop = False
        Me.grpDataudtraekParametre.Text = "Parametre til dataudtræk"
        '
        'grpExcel
        '
        Me.grpExcel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpExcel.Controls.Add(Me.rdbExcelImporterDataINytArk)
        Me.grpExcel.Controls.Add(Me.rdbExcelImporterDataIAktivArk)
        Me.grpExcel.Controls.Add(Me.txtNytArkNavn)
        Me.grpExcel.Location = New System.Drawing.Point(12, 321)
        Me.grpExcel.Name = "grpExcel"
        Me.grpExcel.Size = New System.Drawing.Size(677, 73)
        Me.grpExcel.TabIndex = 2
        Me.grpExcel.TabStop = False
        Me.grpExcel.Text = "Ark"
        '
        'rdbExcelImporterDataINytArk
        '
        Me.rdbExcelImporterDataINytArk.AutoSize = True
        Me.rdbExcelImporterDataINytArk.Location = New System.Drawing.Point(17, 42)
        Me.rdbExcelImporterDataINytArk.Name = "rdbExcelImporterDataINytArk"
        Me.rdbExcelImporterDataINytArk.Size = New System.Drawing.Size(189, 17)
        Me.rdbExcelImporterDataINytArk.TabIndex = 1
        Me.rdbExcelImporterDataINytArk.TabStop = True
        Me.rdbExcelImporterDataINytArk.Text = "Importer data i nyt ark med navnet:"
        Me.rdbExcelImporterDataINytArk.UseVisualStyleBackColor = True
        '
        'rdbExcelImporterDataIAktivArk
        '
        Me.rdbExcelImporterDataIAktivArk.AutoSize = True
        Me.rdbExcelImporterDataIAktivArk.Checked = True
        Me.rdbExcelImporterDataIAktivArk.Location = New System.Drawing.Point(17, 19)
        Me.rdbExcelImporterDataIAktivArk.Name = "rdbExcelImporterDataIAktivArk"
        Me.rdbExcelImporterDataIAktivArk.Size = New System.Drawing.Size(136, 17)
        Me.rdbExcelImporterDataIAktivArk.TabIndex = 0
        Me.rdbExcelImporterDataIAktivArk.TabStop = True
        Me.rdbExcelImporterDataIAktivArk.Text = "Importer data i aktiv ark"
        Me.rdbExcelImporterDataIAktivArk.UseVisualStyleBackColor = True
        '
        'txtNytArkNavn
        '
        Me.txtNytArkNavn.Location = New System.Drawing.Point(212, 42)
        Me.txtNytArkNavn.Name = "txtNytArkNavn"
        Me.txtNytArkNavn.Size = New System.Drawing.Size(459, 20)
        Me.txtNytArkNavn.TabIndex = 2
        '
        'treeDataudtraek
        '
        Me.treeDataudtraek.Location = New System.Drawing.Point(12, 12)
        Me.treeDataudtraek.Name = "treeDataudtraek"
        Me.treeDataudtraek.Size = New System.Drawing.Size(307, 303)
        Me.treeDataudtraek.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.txtExcelUdskiftDatoerFoerSkaeringsdato)
        Me.GroupBox1.Controls.Add(Me.lblExcelUdskiftDatoerFoerSkaeringsdato)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 400)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(677, 67)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Datoer"
        '
        'txtExcelUdskiftDatoerFoerSkaeringsdato
        '
        Me.txtExcelUdskiftDatoerFoerSkaeringsdato.Location = New System.Drawing.Point(212, 25)
        Me.txtExcelUdskiftDatoerFoerSkaeringsdato.Name = "txtExcelUdskiftDatoerFoerSkaeringsdato"
        Me.txtExcelUdskiftDatoerFoerSkaeringsdato.Size = New System.Drawing.Size(69, 20)
        Me.txtExcelUdskiftDatoerFoerSkaeringsdato.TabIndex = 3
        '
        'lblExcelUdskiftDatoerFoerSkaeringsdato
        '
        Me.lblExcelUdskiftDatoerFoerSkaeringsdato.AutoSize = True
        Me.lblExcelUdskiftDatoerFoerSkaeringsdato.Location = New System.Drawing.Point(14, 28)
        Me.lblExcelUdskiftDatoerFoerSkaeringsdato.Name = "lblExcelUdskiftDatoerFoerSkaeringsdato"
        Me.lblExcelUdskiftDatoerFoerSkaeringsdato.Size = New System.Drawing.Size(193, 13)
        Me.lblExcelUdskiftDatoerFoerSkaeringsdato.TabIndex = 0
        Me.lblExcelUdskiftDatoerFoerSkaeringsdato.Text = "Datoer før DD-MM-YYYY udskiftes med"
        '
        'FrmDataudtraekOversigt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(701, 520)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.treeDataudtraek)
        Me.Controls.Add(Me.grpExcel)
        Me.Controls.Add(Me.grpDataudtraekParametre)
        Me.Controls.Add(Me.cmdHentUdtraek)
        Me.Controls.Add(Me.cmdLuk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDataudtraekOversigt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Oversigt over tilgængelige dataudtræk"
        Me.grpExcel.ResumeLayout(False)
        Me.grpExcel.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdLuk As System.Windows.Forms.Button
    Friend WithEvents cmdHentUdtraek As System.Windows.Forms.Button
    Friend WithEvents grpDataudtraekParametre As System.Windows.Forms.GroupBox
    Friend WithEvents grpExcel As System.Windows.Forms.GroupBox
    Friend WithEvents txtNytArkNavn As System.Windows.Forms.TextBox
    Friend WithEvents rdbExcelImporterDataINytArk As System.Windows.Forms.RadioButton
    Friend WithEvents rdbExcelImporterDataIAktivArk As System.Windows.Forms.RadioButton
    Friend WithEvents treeDataudtraek As System.Windows.Forms.TreeView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtExcelUdskiftDatoerFoerSkaeringsdato As System.Windows.Forms.TextBox
    Friend WithEvents lblExcelUdskiftDatoerFoerSkaeringsdato As System.Windows.Forms.Label
End Class
