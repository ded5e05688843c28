''' <summary>
''' Message popup that sits hidden in a corner of a screen. Setting WinPopupAutoShow to True
''' shows WinPopupTitulo and WinPopupMensaje; with WinPopupGosth the popup fades in and out, one
''' step every WinPopupGosthSpeed milliseconds; with WinPopupAutoHide it hides itself after a few
''' seconds. A click hides it at once.
''' </summary>
Public Class WinPopup
    Inherits Control

    Private Const PasosFundido As Integer = 10
    Private Const MilisegundosVisible As Integer = 4000

    Private Enum Fase
        Oculto
        Entrando
        Visible
        Saliendo
    End Enum

    Private WithEvents mTimer As New Timer()
    Private mFase As Fase = Fase.Oculto
    Private mPaso As Integer
    Private mEsperado As Integer

    Private mAutoShow As Boolean
    Private mGosthSpeed As Integer = 25
    Private mTitulo As String = ""
    Private mMensaje As String = ""

    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        BackColor = SystemColors.ActiveCaption
        ForeColor = SystemColors.ControlText
        Size = New Size(230, 100)
    End Sub

    ''' <summary>Hides the popup by itself after it has been shown a few seconds.</summary>
    Public Property WinPopupAutoHide() As Boolean

    ''' <summary>Fade in and out instead of appearing and disappearing at once.</summary>
    Public Property WinPopupGosth() As Boolean

    ''' <summary>Milliseconds between two steps of the fade.</summary>
    Public Property WinPopupGosthSpeed() As Integer
        Get
            Return mGosthSpeed
        End Get
        Set(ByVal value As Integer)
            mGosthSpeed = Math.Max(1, value)
        End Set
    End Property

    Public Property WinPopupTitulo() As String
        Get
            Return mTitulo
        End Get
        Set(ByVal value As String)
            mTitulo = If(value, "")
            Invalidate()
        End Set
    End Property

    Public Property WinPopupMensaje() As String
        Get
            Return mMensaje
        End Get
        Set(ByVal value As String)
            mMensaje = If(value, "")
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' True shows the popup (again, from the start, if it was already showing); False hides it.
    ''' It goes back to False when the popup hides itself.
    ''' </summary>
    Public Property WinPopupAutoShow() As Boolean
        Get
            Return mAutoShow
        End Get
        Set(ByVal value As Boolean)
            mAutoShow = value
            If value Then
                Mostrar()
            ElseIf mFase <> Fase.Oculto Then
                Ocultar()
            End If
        End Set
    End Property

    Private Sub Mostrar()
        mFase = Fase.Entrando
        mPaso = 0
        mEsperado = 0
        Visible = True
        BringToFront()
        Invalidate()
        ' The first tick decides whether to fade, so WinPopupGosth may still be set after
        ' WinPopupAutoShow, as the screens do.
        mTimer.Interval = 1
        mTimer.Start()
    End Sub

    Private Sub Ocultar()
        mTimer.Stop()
        mFase = Fase.Oculto
        mAutoShow = False
        Visible = False
    End Sub

    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
        Select Case mFase
            Case Fase.Entrando
                If WinPopupGosth AndAlso mPaso < PasosFundido Then
                    mPaso += 1
                    mTimer.Interval = mGosthSpeed
                Else
                    mPaso = PasosFundido
                    mFase = Fase.Visible
                    mTimer.Interval = 100
                End If
            Case Fase.Visible
                If WinPopupAutoHide Then
                    mEsperado += mTimer.Interval
                    If mEsperado >= MilisegundosVisible Then
                        mFase = Fase.Saliendo
                        mTimer.Interval = mGosthSpeed
                    End If
                End If
            Case Fase.Saliendo
                If WinPopupGosth AndAlso mPaso > 0 Then
                    mPaso -= 1
                Else
                    Ocultar()
                    Return
                End If
        End Select
        Invalidate()
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
        Ocultar()
    End Sub

    ''' <summary>The popup's colours blended with its parent's, by the step of the fade.</summary>
    Private Function Mezcla(ByVal color As Color, ByVal fondo As Color) As Color
        Dim f As Double = If(WinPopupGosth, mPaso / PasosFundido, 1.0)
        Return Color.FromArgb(CInt(fondo.R + (CInt(color.R) - fondo.R) * f),
                              CInt(fondo.G + (CInt(color.G) - fondo.G) * f),
                              CInt(fondo.B + (CInt(color.B) - fondo.B) * f))
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim fondo As Color = If(Parent IsNot Nothing, Parent.BackColor, SystemColors.Control)
        Dim g As Graphics = e.Graphics
        Dim area As Rectangle = ClientRectangle
        Using pincel As New SolidBrush(Mezcla(BackColor, fondo))
            g.FillRectangle(pincel, area)
        End Using
        Using lapiz As New Pen(Mezcla(SystemColors.ActiveBorder, fondo))
            g.DrawRectangle(lapiz, 0, 0, area.Width - 1, area.Height - 1)
        End Using
        Dim texto As Color = Mezcla(ForeColor, fondo)
        Using negrita As New Font(Font, FontStyle.Bold)
            Dim alto As Integer = negrita.Height + 6
            TextRenderer.DrawText(g, mTitulo, negrita, New Rectangle(6, 3, area.Width - 12, alto), texto,
                                  TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
            TextRenderer.DrawText(g, mMensaje, Font, New Rectangle(6, alto, area.Width - 12, area.Height - alto - 4), texto,
                                  TextFormatFlags.Left Or TextFormatFlags.WordBreak)
        End Using
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then mTimer.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
