''' <summary>
''' The rest of the class that no piece holds, as every screen of the program has it: the gradient
''' background and its two colour pickers (ColorChanged, OnPaintBackground, _Resize), the window
''' state and colours kept in ElriVo.xml (Configuraciones on load, _Closing on close), Escape to
''' close (Salir) and the cleared criteria with the current month as the period (Limpiar).
''' </summary>
Partial Public Class RangoPagoComplementoBancoFamiliar
    Inherits System.Windows.Forms.Form

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brocha As System.Drawing.Brush = Nothing
        Try
            brocha = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brocha, ClientRectangle)
        Catch
        Finally
            If brocha IsNot Nothing Then brocha.Dispose()
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
    End Sub

    ''' <summary>The settings file ElriVo.xml beside the program.</summary>
    Private Function ArchivoConfiguracion() As IO.FileInfo
        Return New IO.FileInfo(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\ElriVo.xml")
    End Function

    Private Sub Configuraciones()
        Dim lector As New Xml.XmlDocument
        lector.Load(ArchivoConfiguracion.FullName)
        For Each nodo As Xml.XmlNode In lector.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Name Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Name & "Color1" Then
                    TopLeftColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Name & "Color2" Then
                    BottomRightColor.Color = ColorDesdeNombre(nodo.Attributes.GetNamedItem("value").Value)
                End If
            End If
        Next
    End Sub

    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim lector As New Xml.XmlDocument
        lector.Load(ArchivoConfiguracion.FullName)
        For Each nodo As Xml.XmlNode In lector.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Name Then
                    nodo.Attributes.GetNamedItem("value").Value = If(WindowState = FormWindowState.Maximized, "1", "0")
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Name & "Color1" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.TopLeftColor.Color.Name.ToString
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Name & "Color2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Me.BottomRightColor.Color.Name.ToString
                End If
            End If
        Next
        lector.Save(ArchivoConfiguracion.FullName)
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Asc(e.KeyChar) = 27 Then
            Close()
        End If
    End Sub

    Private Sub Limpiar()
        condicion = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha3.ResetText()
        Fecha4.ResetText()
        TextBox1.Text = ""
        TextBox10.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        Label1.Text = ""
        Label7.Text = ""
        Label11.Text = ""
        Label22.Text = ""
        Fecha1.Text = New Date(Now.Year, Now.Month, 1).ToShortDateString
        Fecha2.Text = New Date(Now.Year, Now.Month, Date.DaysInMonth(Now.Year, Now.Month)).ToShortDateString
    End Sub

End Class
