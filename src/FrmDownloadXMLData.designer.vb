<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDownloadXMLData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDownloadXMLData))
        Me.lblDanUdtraekPaaServer = New System.Windows.Forms.Label()
        Me.pgbDownloadUdtraek = New System.Windows.Forms.ProgressBar()
        Me.lblDownloadUdtraek = New System.Windows.Forms.Label()
        Me.picImporterXML = New System.Windows.Forms.PictureBox()
        Me.picDownloadUdtraek = New System.Windows.Forms.PictureBox()
        Me.picDanUdtraekPaaServer = New System.Windows.Forms.PictureBox()
        Me.lblImporterXML = New System.Windows.Forms.Label()
        CType(Me.picImporterXML, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDownloadUdtraek, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDanUdtraekPaaServer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblDanUdtraekPaaServer
        '
        Me.lblDanUdtraekPaaServer.AutoSize = True
        Me.lblDanUdtraekPaaServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDanUdtraekPaaServer.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lblDanUdtraekPaaServer.Location = New System.Drawing.Point(114, 44)
        Me.lblDanUdtraekPaaServer.Name = "lblDanUdtraekPaaServer"
        Me.lblDanUdtraekPaaServer.Size = New System.Drawing.Size(272, 17)
        Me.lblDanUdtraekPaaServer.TabIndex = 0
        Me.lblDanUdtraekPaaServer.Text = "Danner udtræk på server - vent venligst..."
        '
        'pgbDownloadUdtraek
        '
        Me.pgbDownloadUdtraek.Location = New System.Drawing.Point(117, 157)
        Me.pgbDownloadUdtraek.MarqueeAnimationSpeed = 0
        Me.pgbDownloadUdtraek.Name = "pgbDownloadUdtraek"
        Me.pgbDownloadUdtraek.Size = New System.Drawing.Size(269, 15)
        Me.pgbDownloadUdtraek.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.pgbDownloadUdtraek.TabIndex = 1
        '
        'lblDownloadUdtraek
        '
        Me.lblDownloadUdtraek.AutoSize = True
        Me.lblDownloadUdtraek.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDownloadUdtraek.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lblDownloadUdtraek.Location = New System.Drawing.Point(114, 137)
        Me.lblDownloadUdtraek.Name = "lblDownloadUdtraek"
        Me.lblDownloadUdtraek.Size = New System.Drawing.Size(252, 17)
        Me.lblDownloadUdtraek.TabIndex = 4
        Me.lblDownloadUdtraek.Text = "Henter data fra server - vent venligst..."
        '
        'picImporterXML
        '
        Me.picImporterXML.BackgroundImage = My.Resources.Resources.chart_area
        Me.picImporterXML.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picImporterXML.Location = New System.Drawing.Point(12, 220)
        Me.picImporterXML.Name = "picImporterXML"
        Me.picImporterXML.Size = New System.Drawing.Size(75, 75)
        Me.picImporterXML.TabIndex = 5
        Me.picImporterXML.TabStop = False
        '
        'picDownloadUdtraek
        '
        Me.picDownloadUdtraek.BackgroundImage = My.Resources.Resources.server_to_client
        Me.picDownloadUdtraek.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picDownloadUdtraek.Location = New System.Drawing.Point(12, 114)
        Me.picDownloadUdtraek.Name = "picDownloadUdtraek"
        Me.picDownloadUdtraek.Size = New System.Drawing.Size(75, 75)
        Me.picDownloadUdtraek.TabIndex = 3
        Me.picDownloadUdtraek.TabStop = False
        '
        'picDanUdtraekPaaServer
        '
        Me.picDanUdtraekPaaServer.BackgroundImage = My.Resources.Resources.data_gear
        Me.picDanUdtraekPaaServer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picDanUdtraekPaaServer.Location = New System.Drawing.Point(12, 12)
        Me.picDanUdtraekPaaServer.Name = "picDanUdtraekPaaServer"
        Me.picDanUdtraekPaaServer.Size = New System.Drawing.Size(75, 75)
        Me.picDanUdtraekPaaServer.TabIndex = 2
        Me.picDanUdtraekPaaServer.TabStop = False
        '
        'lblImporterXML
        '
        Me.lblImporterXML.AutoSize = True
        Me.lblImporterXML.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImporterXML.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.lblImporterXML.Location = New System.Drawing.Point(114, 247)
        Me.lblImporterXML.Name = "lblImporterXML"
        Me.lblImporterXML.Size = New System.Drawing.Size(253, 17)
        Me.lblImporterXML.TabIndex = 6
        Me.lblImporterXML.Text = "Importerer data i Excel - vent venligst..."
        '
        'FrmDownloadXMLData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(406, 316)
        Me.Controls.Add(Me.lblImporterXML)
        Me.Controls.Add(Me.picImporterXML)
        Me.Controls.Add(Me.lblDownloadUdtraek)
        Me.Controls.Add(Me.picDownloadUdtraek)
        Me.Controls.Add(Me.picDanUdtraekPaaServer)
        Me.Controls.Add(Me.pgbDownloadUdtraek)
        Me.Controls.Add(Me.lblDanUdtraekPaaServer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDownloadXMLData"
        Me.Opacity = 0.9R
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Contoso Excel Webservice"
        CType(Me.picImporterXML, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDownloadUdtraek, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDanUdtraekPaaServer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDanUdtraekPaaServer As System.Windows.Forms.Label
    Friend WithEvents pgbDownloadUdtraek As System.Windows.Forms.ProgressBar
    Friend WithEvents picDanUdtraekPaaServer As System.Windows.Forms.PictureBox
    Friend WithEvents picDownloadUdtraek As System.Windows.Forms.PictureBox
    Friend WithEvents lblDownloadUdtraek As System.Windows.Forms.Label
    Friend WithEvents picImporterXML As System.Windows.Forms.PictureBox
    Friend WithEvents lblImporterXML As System.Windows.Forms.Label
End Class
