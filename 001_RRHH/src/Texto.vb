''' <summary>
''' The text editor of a document's file (an RTF text). It opens the file at direccion, Guardar
''' writes the text back there (asking for a file name when there is none yet) and Abrir
''' (MenuItem4) loads another file. The caller reads direccion back when the dialog closes: still
''' empty when nothing was saved or opened.
''' </summary>
Public Class Texto
    Inherits System.Windows.Forms.Form

    Public direccion As String = ""

    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem4, Me.MenuItem2, Me.MenuItem3})
        Me.MenuItem1.Text = "&Archivo"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 0
        Me.MenuItem4.Text = "&Abrir..."
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Shortcut = System.Windows.Forms.Shortcut.CtrlG
        Me.MenuItem2.Text = "&Guardar"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "&Salir"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.TabIndex = 0
        Me.RichTextBox1.Text = ""
        '
        'Texto
        '
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Menu = Me.MainMenu1
        Me.Name = "Texto"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Texto"
        Me.ResumeLayout(False)
    End Sub

    Private Sub Texto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If direccion <> "" AndAlso System.IO.File.Exists(direccion) Then
            RichTextBox1.LoadFile(direccion, System.Windows.Forms.RichTextBoxStreamType.RichText)
        End If
    End Sub

    ''' <summary>Abrir: loads an RTF file chosen by the user; direccion becomes its path.</summary>
    Private Sub MenuItem4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Using dialogo As New System.Windows.Forms.OpenFileDialog
            dialogo.Filter = "Documentos RTF (*.rtf)|*.rtf"
            If dialogo.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            direccion = dialogo.FileName
        End Using
        RichTextBox1.LoadFile(direccion, System.Windows.Forms.RichTextBoxStreamType.RichText)
    End Sub

    ''' <summary>Guardar: writes the text to direccion, first asking where when it is empty.</summary>
    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        If direccion = "" Then
            Using dialogo As New System.Windows.Forms.SaveFileDialog
                dialogo.Filter = "Documentos RTF (*.rtf)|*.rtf"
                dialogo.DefaultExt = "rtf"
                If dialogo.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                direccion = dialogo.FileName
            End Using
        End If
        RichTextBox1.SaveFile(direccion, System.Windows.Forms.RichTextBoxStreamType.RichText)
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Me.Close()
    End Sub

End Class
