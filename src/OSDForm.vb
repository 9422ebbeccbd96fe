' Shows a transient on-screen display window that animates in, stays for a time based on its text
' length, animates out and then closes itself. A caller positions the form and sets its text, then
' calls osdShow, which records that resting position, places or fades the form according to
' GlobalVars.WAShowSongIn and starts timerShow. Each tick then advances OSDStage: 0 animates in, 1
' sets the hold time, 2 and 3 wait and reset, 4 animates out according to
' GlobalVars.WAShowSongOut, and 5 closes. currSTEP counts ticks in both animations and is reset to
' 0 between them.
Imports System.Runtime.InteropServices
Imports System.Drawing.Text


Partial Public Class OSDForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' With SWP_NOMOVE Or SWP_NOSIZE (value 3), the position and size arguments are ignored, so the
    ''' call only changes the window's z-order.
    ''' </summary>
    Private Declare Function SetWindowPos Lib "user32" (ByVal hwnd As IntPtr, ByVal hWndInsertAfter As Integer, _
    ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Const HWND_TOPMOST As Short = -1
    Const HWND_BOTTOM As Short = 1
    Const HWND_NOTOPMOST As Short = -2
    Const HWND_TOP As Short = 0
    Const SWP_NOMOVE As Short = &H2
    Const SWP_NOSIZE As Short = &H1
    Dim idealLEFT As Int32
    Dim idealTOP As Int32
    ''' <summary>
    ''' Number of ticks in each animation; at a 15 ms interval this is nominally 750 ms.
    ''' </summary>
    Dim maxSTEPS As Integer = 50
    Public currSTEP As Integer = 0
    Public OSDStage As Int32 = 0

    Private Sub osdform_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The form stays hidden with the timer stopped until osdShow runs.
        Me.Visible = False

        Me.timerShow.Stop()
        Me.TopMost = True

    End Sub

    Sub osdShow()
        Me.Visible = False
        SetWindowPos(Me.Handle, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)


        OSDStage = 0

        ' The caller must set Left and Top before osdShow, because slides start or end at this
        ' position and stage 0 snaps back to it.
        idealLEFT = Me.Left
        idealTOP = Me.Top

        Select Case GlobalVars.WAShowSongIn

            Case "FADEIN"
                ' Fades ramp opacity up to WAShowSongAlpha, read as a percent, so 80 means 0.8.
                Me.Opacity = 0.001
            Case "APPEAR"
                Me.Opacity = GlobalVars.WAShowSongAlpha / 100
            Case "SLIDELEFT"
                Me.Opacity = GlobalVars.WAShowSongAlpha / 100
                ' The name gives the direction of travel: SLIDELEFT starts just past the right
                ' edge of the primary screen and moves left.
                Me.Left = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Right
            Case "SLIDERIGHT"
                Me.Opacity = GlobalVars.WAShowSongAlpha / 100
                Me.Left = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Left - Me.Width
            Case "SLIDEUP"
                Me.Opacity = GlobalVars.WAShowSongAlpha / 100
                Me.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Bottom
            Case "SLIDEDOWN"
                Me.Opacity = GlobalVars.WAShowSongAlpha / 100
                Me.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Top - Me.Height
            Case "FADELEFT"
                Me.Opacity = 0.001
                Me.Left = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Right
            Case "FADERIGHT"
                Me.Opacity = 0.001
                Me.Left = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Left - Me.Width
            Case "FADEUP"
                Me.Opacity = 0.001
                Me.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Bottom
            Case "FADEDOWN"
                Me.Opacity = 0.001
                Me.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Top - Me.Height
            Case Else
                ' An unrecognised value is rewritten to APPEAR in the shared setting, so the
                ' timer's stage 0 handles it the same way.
                GlobalVars.WAShowSongIn = "APPEAR"
                Me.Opacity = GlobalVars.WAShowSongAlpha / 100
        End Select

        Me.Visible = True

        Me.timerShow.Interval = 15
        Me.timerShow.Start()

    End Sub

    Private Sub timerShow_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timerShow.Tick
        Dim counter As Int32
        Dim thistime As Int32

        ' Stages are checked from highest to lowest, and each stage that changes OSDStage exits,
        ' so a tick never runs two stages.
        If OSDStage = 5 Then
            Me.Close()
            Exit Sub
        End If

        If OSDStage = 4 Then
            currSTEP += 1


            ' DISAPPEAR hides the form at once, and stage 5 closes it on the next tick.
            If GlobalVars.WAShowSongOut = "DISAPPEAR" Then
                Me.Visible = False
                OSDStage = 5
            End If

            If Strings.Left(GlobalVars.WAShowSongOut, 4) = "FADE" Then
                ' For example, with alpha 80 at step 25 of 50, opacity is 0.8 * 0.5 = 0.4.
                Me.Opacity = (GlobalVars.WAShowSongAlpha / 100) * ((maxSTEPS - currSTEP) / maxSTEPS)
            End If

            ' Directions are matched by suffix, so FADELEFT both fades and slides, while an out
            ' value with no direction suffix only changes opacity.
            If Strings.Right(GlobalVars.WAShowSongOut, 4) = "LEFT" Then
                ' For example, with idealLEFT 100 and Width 200 on a screen whose left edge is 0,
                ' step 25 gives 0.5 * 300 - 200 = -50, and step 50 gives -200.
                Me.Left = (((maxSTEPS - currSTEP) / maxSTEPS) * (idealLEFT - System.Windows.Forms.Screen.PrimaryScreen.Bounds.Left + Me.Width)) - Me.Width
            ElseIf Strings.Right(GlobalVars.WAShowSongOut, 5) = "RIGHT" Then
                ' For example, with idealLEFT 1700 and Bounds.Right 1920, step 25 gives 1700 + 0.5
                ' * 220 = 1810.
                Me.Left = idealLEFT + ((currSTEP / maxSTEPS) * (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Right - idealLEFT))
            ElseIf Strings.Right(GlobalVars.WAShowSongOut, 4) = "DOWN" Then
                Me.Top = idealTOP + ((currSTEP / maxSTEPS) * (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Bottom - idealTOP))
            ElseIf Strings.Right(GlobalVars.WAShowSongOut, 2) = "UP" Then
                Me.Top = (((maxSTEPS - currSTEP) / maxSTEPS) * (idealTOP - System.Windows.Forms.Screen.PrimaryScreen.Bounds.Top + Me.Height)) - Me.Height
            End If


            If currSTEP = maxSTEPS Then
                Me.Visible = False
                OSDStage = 5
            End If


            Exit Sub
        End If

        If OSDStage = 3 Then

            ' The hold interval has passed, so the timer goes back to 15 ms steps and currSTEP
            ' restarts at 0 for the exit animation.
            Me.timerShow.Interval = 15
            currSTEP = 0
            OSDStage = 4

            Exit Sub
        End If


        ' Stage 2 only uses up the single long hold tick.
        If OSDStage = 2 Then
            OSDStage = 3
            Exit Sub
        End If

        If OSDStage = 1 Then


            ' The hold grows by a shrinking amount for each character: with three characters the
            ' interval is 1 + 300 + 270 + 243 = 814 ms. Empty text leaves it at 1 ms.
            thistime = 300


            Me.timerShow.Interval = 1

            For counter = 1 To Len(Me.Text)
                Me.timerShow.Interval = Me.timerShow.Interval + thistime
                ' thistime is an Int32, so each product is rounded back to a whole number.
                thistime = thistime * 0.9
            Next

            OSDStage = 2
            Exit Sub
        End If

        If OSDStage = 0 Then
            currSTEP += 1

            ' APPEAR needs no animation and moves to the hold stage on its first tick.
            If GlobalVars.WAShowSongIn = "APPEAR" Then
                Me.Opacity = GlobalVars.WAShowSongAlpha / 100
                OSDStage = 1
            End If

            If Strings.Left(GlobalVars.WAShowSongIn, 4) = "FADE" Then
                Me.Opacity = (GlobalVars.WAShowSongAlpha / 100) * (currSTEP / maxSTEPS)
            End If

            If Strings.Right(GlobalVars.WAShowSongIn, 4) = "LEFT" Then
                ' For example, with Bounds.Right 1920 and idealLEFT 1700, step 25 places the form
                ' at 1920 - 0.5 * 220 = 1810.
                Me.Left = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Right - ((currSTEP / maxSTEPS) * (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Right - idealLEFT))
            ElseIf Strings.Right(GlobalVars.WAShowSongIn, 5) = "RIGHT" Then
                Me.Left = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Left - Me.Width) + ((currSTEP / maxSTEPS) * (idealLEFT - System.Windows.Forms.Screen.PrimaryScreen.Bounds.Left + Me.Width))
            ElseIf Strings.Right(GlobalVars.WAShowSongIn, 4) = "DOWN" Then
                Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Top - Me.Height) + ((currSTEP / maxSTEPS) * (idealTOP - System.Windows.Forms.Screen.PrimaryScreen.Bounds.Top + Me.Height))
            ElseIf Strings.Right(GlobalVars.WAShowSongIn, 2) = "UP" Then
                Me.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Bottom - ((currSTEP / maxSTEPS) * (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Bottom - idealTOP))
            End If

            If currSTEP = maxSTEPS Then
                ' Snapping to the exact stored position and alpha clears any rounding left by the
                ' stepwise moves.
                Me.Left = idealLEFT
                Me.Top = idealTOP

                Me.Opacity = GlobalVars.WAShowSongAlpha / 100

                OSDStage = 1

            End If


        End If

    End Sub

    ''' <summary>
    ''' Clicking the label or giving it focus dismisses the display early.
    ''' </summary>
    Private Sub lblText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblText.Click
        Me.Close()
    End Sub

    Private Sub lblText_enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblText.Enter
        Me.Close()
    End Sub

    Private Sub osdform_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Me.Hide()
        Me.Visible = False
        Me.Close()
    End Sub

End Class
