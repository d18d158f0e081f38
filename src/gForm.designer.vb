Partial Public Class gForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(gForm))
        Me.dg = New swCP3report.myDataGrid.myDataGrid()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuSelDir = New System.Windows.Forms.MenuItem()
        Me.mnuSepExport = New System.Windows.Forms.MenuItem()
        Me.mnuExportCSV = New System.Windows.Forms.MenuItem()
        Me.mnuExportHTML = New System.Windows.Forms.MenuItem()
        Me.mnuExportSQL = New System.Windows.Forms.MenuItem()
        Me.mnuExportXML = New System.Windows.Forms.MenuItem()
        Me.mnuSepPrint = New System.Windows.Forms.MenuItem()
        Me.mnuPrintSetup = New System.Windows.Forms.MenuItem()
        Me.mnuPrintPreview = New System.Windows.Forms.MenuItem()
        Me.mnuPrint = New System.Windows.Forms.MenuItem()
        Me.mnuSepCPValues = New System.Windows.Forms.MenuItem()
        Me.mnuReloadAll = New System.Windows.Forms.MenuItem()
        Me.mnuSaveAll = New System.Windows.Forms.MenuItem()
        Me.mnuSepQuit = New System.Windows.Forms.MenuItem()
        Me.mnuQuit = New System.Windows.Forms.MenuItem()
        Me.mnuAbout = New System.Windows.Forms.MenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dg
        '
        Me.dg.BackgroundColor = System.Drawing.Color.Silver
        Me.dg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dg.CaptionBackColor = System.Drawing.SystemColors.Window
        Me.dg.CaptionForeColor = System.Drawing.Color.Black
        Me.dg.CaptionText = "test"
        Me.dg.CaptionVisible = False
        Me.dg.DataMember = ""
        Me.dg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dg.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dg.Location = New System.Drawing.Point(0, 0)
        Me.dg.Name = "dg"
        Me.dg.PreferredColumnWidth = 100
        Me.dg.Size = New System.Drawing.Size(584, 409)
        Me.dg.TabIndex = 1
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuAbout})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSelDir, Me.mnuSepExport, Me.mnuExportCSV, Me.mnuExportHTML, Me.mnuExportSQL, Me.mnuExportXML, Me.mnuSepPrint, Me.mnuPrintSetup, Me.mnuPrintPreview, Me.mnuPrint, Me.mnuSepCPValues, Me.mnuReloadAll, Me.mnuSaveAll, Me.mnuSepQuit, Me.mnuQuit})
        Me.mnuFile.Text = "&File"
        '
        'mnuSelDir
        '
        Me.mnuSelDir.Index = 0
        Me.mnuSelDir.Text = "Select &Directory"
        '
        'mnuSepExport
        '
        Me.mnuSepExport.Index = 1
        Me.mnuSepExport.Text = "-"
        '
        'mnuExportCSV
        '
        Me.mnuExportCSV.Index = 2
        Me.mnuExportCSV.Text = "Export &CSV File"
        '
        'mnuExportHTML
        '
        Me.mnuExportHTML.Index = 3
        Me.mnuExportHTML.Text = "Export &HTML File"
        '
        'mnuExportSQL
        '
        Me.mnuExportSQL.Index = 4
        Me.mnuExportSQL.Text = "Export &SQL Script File"
        '
        'mnuExportXML
        '
        Me.mnuExportXML.Index = 5
        Me.mnuExportXML.Text = "Export &XML File"
        '
        'mnuSepPrint
        '
        Me.mnuSepPrint.Index = 6
        Me.mnuSepPrint.Text = "-"
        '
        'mnuPrintSetup
        '
        Me.mnuPrintSetup.Index = 7
        Me.mnuPrintSetup.Text = "Print Se&tup"
        '
        'mnuPrintPreview
        '
        Me.mnuPrintPreview.Index = 8
        Me.mnuPrintPreview.Text = "P&rint Preview"
        '
        'mnuPrint
        '
        Me.mnuPrint.Index = 9
        Me.mnuPrint.Text = "&Print"
        '
        'mnuSepCPValues
        '
        Me.mnuSepCPValues.Index = 10
        Me.mnuSepCPValues.Text = "-"
        '
        'mnuReloadAll
        '
        Me.mnuReloadAll.Index = 11
        Me.mnuReloadAll.Text = "Reload All CP Values"
        '
        'mnuSaveAll
        '
        Me.mnuSaveAll.Index = 12
        Me.mnuSaveAll.Text = "Save All CP Values"
        '
        'mnuSepQuit
        '
        Me.mnuSepQuit.Index = 13
        Me.mnuSepQuit.Text = "-"
        '
        'mnuQuit
        '
        Me.mnuQuit.Index = 14
        Me.mnuQuit.Text = "Quit"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 1
        Me.mnuAbout.Text = "&About"
        '
        'gForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(584, 409)
        Me.Controls.Add(Me.dg)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "gForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "gForm"
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents dg As swCP3report.myDataGrid.myDataGrid
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelDir As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSepQuit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuQuit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSepPrint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintPreview As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrintSetup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSepCPValues As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReloadAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSepExport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExportCSV As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExportXML As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mnuExportHTML As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExportSQL As System.Windows.Forms.MenuItem
End Class
