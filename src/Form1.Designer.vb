<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    'Note: the following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem_File = New System.Windows.Forms.MenuItem()
        Me.MenuItem_File_Apri = New System.Windows.Forms.MenuItem()
        Me.MenuItem_Seleziona_Folder = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem_File_Esci = New System.Windows.Forms.MenuItem()
        Me.MenuOpzioni = New System.Windows.Forms.MenuItem()
        Me.MenuOpzioni_Modo_Utente = New System.Windows.Forms.MenuItem()
        Me.menu_CreaPDF1 = New System.Windows.Forms.MenuItem()
        Me.menu_CreaPDF2 = New System.Windows.Forms.MenuItem()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.cmbLingua = New System.Windows.Forms.ComboBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.lblCiclo = New System.Windows.Forms.Label()
        Me.Btn_Indietro = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(30, 60)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(735, 700)
        Me.ListView1.TabIndex = 15
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_File, Me.MenuOpzioni})
        '
        'MenuItem_File
        '
        Me.MenuItem_File.Index = 0
        Me.MenuItem_File.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_File_Apri, Me.MenuItem_Seleziona_Folder, Me.MenuItem3, Me.MenuItem_File_Esci})
        Me.MenuItem_File.Text = "File"
        '
        'MenuItem_File_Apri
        '
        Me.MenuItem_File_Apri.Index = 0
        Me.MenuItem_File_Apri.Text = "Apri"
        '
        'MenuItem_Seleziona_Folder
        '
        Me.MenuItem_Seleziona_Folder.Index = 1
        Me.MenuItem_Seleziona_Folder.Text = "Seleziona"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'MenuItem_File_Esci
        '
        Me.MenuItem_File_Esci.Index = 3
        Me.MenuItem_File_Esci.Text = "Esci"
        '
        'MenuOpzioni
        '
        Me.MenuOpzioni.Index = 1
        Me.MenuOpzioni.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuOpzioni_Modo_Utente, Me.menu_CreaPDF1, Me.menu_CreaPDF2})
        Me.MenuOpzioni.Text = "Opzioni"
        Me.MenuOpzioni.Visible = False
        '
        'MenuOpzioni_Modo_Utente
        '
        Me.MenuOpzioni_Modo_Utente.Index = 0
        Me.MenuOpzioni_Modo_Utente.Text = "Crea Report"
        '
        'menu_CreaPDF1
        '
        Me.menu_CreaPDF1.Index = 1
        Me.menu_CreaPDF1.Text = "Crea PDF del rapporto"
        '
        'menu_CreaPDF2
        '
        Me.menu_CreaPDF2.Index = 2
        Me.menu_CreaPDF2.Text = "Crea PDF della cartella"
        Me.menu_CreaPDF2.Visible = False
        '
        'cmbLingua
        '
        Me.cmbLingua.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLingua.FormattingEnabled = True
        Me.cmbLingua.Items.AddRange(New Object() {"ENGLISH", "ITALIANO", "DEUTSCH", "FRANCAIS", "ESPAÑOL"})
        Me.cmbLingua.Location = New System.Drawing.Point(644, 17)
        Me.cmbLingua.Name = "cmbLingua"
        Me.cmbLingua.Size = New System.Drawing.Size(121, 21)
        Me.cmbLingua.TabIndex = 16
        Me.cmbLingua.Text = "ENGLISH"
        '
        'lblLanguage
        '
        Me.lblLanguage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLanguage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLanguage.Location = New System.Drawing.Point(474, 17)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(164, 21)
        Me.lblLanguage.TabIndex = 17
        Me.lblLanguage.Text = "Language:"
        Me.lblLanguage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCiclo
        '
        Me.lblCiclo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblCiclo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCiclo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCiclo.Location = New System.Drawing.Point(196, 6)
        Me.lblCiclo.Name = "lblCiclo"
        Me.lblCiclo.Size = New System.Drawing.Size(318, 32)
        Me.lblCiclo.TabIndex = 18
        Me.lblCiclo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblCiclo.Visible = False
        '
        'Btn_Indietro
        '
        Me.Btn_Indietro.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Btn_Indietro.Location = New System.Drawing.Point(62, 10)
        Me.Btn_Indietro.Name = "Btn_Indietro"
        Me.Btn_Indietro.Size = New System.Drawing.Size(75, 28)
        Me.Btn_Indietro.TabIndex = 19
        Me.Btn_Indietro.Text = "Back"
        Me.Btn_Indietro.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Menu
        Me.ClientSize = New System.Drawing.Size(794, 791)
        Me.Controls.Add(Me.Btn_Indietro)
        Me.Controls.Add(Me.lblCiclo)
        Me.Controls.Add(Me.lblLanguage)
        Me.Controls.Add(Me.cmbLingua)
        Me.Controls.Add(Me.ListView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_File As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_File_Apri As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_File_Esci As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Seleziona_Folder As System.Windows.Forms.MenuItem
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Public WithEvents MenuOpzioni As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpzioni_Modo_Utente As System.Windows.Forms.MenuItem
    Friend WithEvents cmbLingua As System.Windows.Forms.ComboBox
    Friend WithEvents lblCiclo As System.Windows.Forms.Label
    Friend WithEvents Btn_Indietro As System.Windows.Forms.Button
    Friend WithEvents menu_CreaPDF1 As System.Windows.Forms.MenuItem
    Friend WithEvents menu_CreaPDF2 As System.Windows.Forms.MenuItem
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
End Class
