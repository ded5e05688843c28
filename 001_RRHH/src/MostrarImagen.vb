''' <summary>
''' The picture viewer that the screens open by clicking a picture (Documentos).
''' </summary>
Public Module VisorImagen

    ''' <summary>
    ''' Shows imagen at full size in a dialog painted from color1 to color2, under the captions
    ''' tituloCodigo and tituloDescripcion with the values codigo and descripcion. Its Cargar button
    ''' picks another picture file: that picture comes back in imagen and its path in direccion.
    ''' </summary>
    Public Sub MostrarImagen(ByVal color1 As Color, ByVal color2 As Color, ByVal tituloCodigo As String, ByVal tituloDescripcion As String, _
    ByVal codigo As String, ByVal descripcion As String, ByRef imagen As Image, ByRef direccion As String)
        Using visor As New frmImagen
            visor.TopLeftColor = color1
            visor.BottomRightColor = color2
            visor.Label1.Text = tituloCodigo
            visor.Label2.Text = codigo
            visor.Label3.Text = tituloDescripcion
            visor.Label4.Text = descripcion
            visor.PictureBox1.Image = imagen
            visor.direccion = direccion
            visor.ShowDialog()
            imagen = visor.PictureBox1.Image
            direccion = visor.direccion
            ' The picture goes back to the screen, so disposing the dialog must not take it along.
            visor.PictureBox1.Image = Nothing
        End Using
    End Sub

End Module

''' <summary>The dialog of MostrarImagen: the picture in a scrolling panel, with its captions and Cargar.</summary>
Public Class frmImagen
    Inherits System.Windows.Forms.Form

    Public TopLeftColor As Color = Color.Ivory
    Public BottomRightColor As Color = Color.DarkSeaGreen
    Public direccion As String = ""

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCargar As System.Windows.Forms.Button
    Friend WithEvents cmdCerrar As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.cmdCargar = New System.Windows.Forms.Button
        Me.cmdCerrar = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 20)
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(116, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(300, 20)
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 20)
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(116, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(400, 20)
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Location = New System.Drawing.Point(8, 60)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(624, 372)
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabStop = False
        '
        'cmdCargar
        '
        Me.cmdCargar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCargar.Location = New System.Drawing.Point(456, 440)
        Me.cmdCargar.Name = "cmdCargar"
        Me.cmdCargar.Size = New System.Drawing.Size(84, 25)
        Me.cmdCargar.TabIndex = 0
        Me.cmdCargar.Text = "&Cargar..."
        '
        'cmdCerrar
        '
        Me.cmdCerrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCerrar.Location = New System.Drawing.Point(548, 440)
        Me.cmdCerrar.Name = "cmdCerrar"
        Me.cmdCerrar.Size = New System.Drawing.Size(84, 25)
        Me.cmdCerrar.TabIndex = 1
        Me.cmdCerrar.Text = "C&errar"
        '
        'frmImagen
        '
        Me.CancelButton = Me.cmdCerrar
        Me.ClientSize = New System.Drawing.Size(640, 473)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmdCargar)
        Me.Controls.Add(Me.cmdCerrar)
        Me.Name = "frmImagen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Imagen"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        If ClientRectangle.Width = 0 OrElse ClientRectangle.Height = 0 Then Return
        Using brocha As New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor, BottomRightColor, _
                    System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brocha, ClientRectangle)
        End Using
    End Sub

    ''' <summary>
    ''' Cargar: shows the picture file chosen and keeps its path. The file stays open while the
    ''' picture is shown; the screen releases the picture before it reads the file.
    ''' </summary>
    Private Sub cmdCargar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCargar.Click
        Using dialogo As New System.Windows.Forms.OpenFileDialog
            dialogo.Filter = "Imágenes (*.jpg;*.jpeg;*.png;*.bmp;*.gif)|*.jpg;*.jpeg;*.png;*.bmp;*.gif"
            If dialogo.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            PictureBox1.Image = System.Drawing.Image.FromFile(dialogo.FileName)
            direccion = dialogo.FileName
        End Using
    End Sub

End Class
