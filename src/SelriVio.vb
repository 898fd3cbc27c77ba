''' <summary>
''' Magnifies the screen around the mouse cursor into the form's background image, and saves either
''' that magnified view or the screen's working area to an image file. A timer tick polls the cursor
''' with GetCursorPos, checks whether it is over the window, redraws through affiche_zone and
''' watches the S key. The wheel handler reads the same inside/outside flag to either change the
''' zoom or resize the window. Saving goes through sauve_zone, which builds the dialog from the
''' installed encoders and resolves one with extension and encodeur. position_Click toggles floating
''' and docked-over-taskbar modes, and the save paths call it in pairs so the mode comes back.
''' </summary>
Class SelriVio

    ' * ASTUCES :

    ' Dimensionner approximativement au ratio 1.33 ("écran 4/3") souhaité
    ' Passer à cliquer "ancrer" pour se caler à la place de la barre des tâches (avec sa hauteur)
    ' Utiliser la fonction "loupe" dans le menu ZOOM (accessibilité universelle) à la place du plein écran ou du bureau
    ' Utiliser "S" pour prendre une capture sauvegardable (menu Jpeg ou Bmp...)

    '"Extension" des APIs windows
    Declare Function GetCursorPos Lib "User32" (ByRef lpPoint As Point) As Integer

    ''' <summary>
    ''' Polled on every tick instead of using form key events, so S is caught even while another
    ''' window has the focus.
    ''' </summary>
    Private Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Integer
    Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    Dim Active As Boolean = True 'Fonctionne-t-on en continu ?
    Dim Hors As Boolean = True 'Sensé représenter l'état extérieurre
    ''' <summary>
    ''' Cursor position from the previous tick, used as the baseline to detect movement and as the
    ''' seed value passed to GetCursorPos.
    ''' </summary>
    Dim ptmem As Point 'Point (récent) du curseur
    ''' <summary>
    ''' Captured once at Load; leaving docked mode moves the window back here, not to wherever it
    ''' was last dragged.
    ''' </summary>
    Dim loc0 As Point 'Position de la fenêtre en cours d'affichage
    Dim taille0 As Size 'Taille en cours d'affichage de la fenêtre
    ''' <summary>
    ''' Read once when the form is created; its centre point is later used to pick the screen whose
    ''' working area and bounds are measured.
    ''' </summary>
    Dim tailleEcran As Size = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Size 'Les dimensions de l'écran
    Dim zoom As Double = 3 'Zoom actuel
    Dim qualite As Integer = 10 'Qualité Jpeg
    Dim comp As Integer = 100
    Dim coul As Long = 256

    Private Sub me_Load(sender As System.Object, e As System.EventArgs) _
           Handles MyBase.Load

        ' Math.Round(zoom * 10) / 10 shows one decimal, so the initial 3 appears as "3".
        Text = "Loupe x" & Str(Math.Round(zoom * 10) / 10) & " (roulette) - Captures (touche ""S"")"
        scrute.Enabled = True
        ' The starting size and location become the restore target of position_Click.
        taille0 = Size
        loc0 = Location
        pointeur.Visible = curseur.Checked

        Dim cross As New CroixSyst(Me.Handle.ToInt32, "", 0) 'Réaliser un effet optique StarTrek lorsq'une commande est lancée

    End Sub

    ''' <summary>
    ''' Disposing the timer here stops any further tick from drawing on a form that is closing.
    ''' </summary>
    Private Sub me_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Désarmer la minuterie système pour plus de 15 ms
        scrute.Dispose()

    End Sub

    Private Sub me_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' Over the window (Hors False) the wheel resizes the window; elsewhere it changes the
        ' zoom.
        If Hors Then
            ' Each event moves the zoom by exactly 0.1 whatever the delta's size: delta 120 gives
            ' +0.1, so 3 becomes 3.1; a negative delta gives -0.1.
            zoom += e.Delta / (10 * Math.Abs(e.Delta))
            If zoom < 0.3 Then zoom = 0.3
            If zoom > 10 Then zoom = 10

            Text = "Loupe x" & Str(Math.Round(zoom * 10) / 10) & " (roulette) - Captures (touche ""S"")"

        Else
            ' Resizing only happens while Height is above 20, so a window shrunk to 20 no longer
            ' answers the wheel.
            If Height>20 Then
                ' The aspect ratio is kept: a 400x300 window (ratio 1.333) grown to height 301
                ' gets width 401.
                Dim ratio As Double = Width / Height
                Height += e.Delta / Math.Abs(e.Delta)
                Width = ratio * Height
            End If
        End If
    End Sub

    Private Sub scrute_Tick(eventSender As System.Object, eventArgs As System.EventArgs) Handles _
        scrute.Tick

        Dim pt As Point
        pt = ptmem
        ' Lets pending messages such as paint and wheel events run before the cursor is sampled.
        System.Windows.Forms.Application.DoEvents()
        GetCursorPos(pt)

        ' Strict comparisons, so a cursor lying exactly on the window's edge counts as outside.
        Hors = Not ((pt.X > Me.Left And pt.X < Me.Right) And (pt.Y > Me.Top And pt.Y < Me.Bottom))

        ' The buttons show only while the cursor is over the window, where they can be clicked.
        SauveEcran.Visible = Not (Hors)
        position.Visible = Not (Hors)
        quitter.Visible = Not (Hors)

        pointeur.Visible = Hors And curseur.Checked

        ' The view is redrawn when the cursor has moved, and on every tick whenever the zoom is
        ' anything other than 4.
        If Not Equals(pt, ptmem) Or Not zoom = 4 Then
            affiche_zone(pt)
        End If
        ptmem = pt


        ' A negative result means the "S" key is down right now, whichever window has focus.
        If GetAsyncKeyState(Keys.S) < 0 Then
            ' The timer is stopped so no tick redraws or retriggers while the save dialog is open.
            scrute.Enabled = False

            ' A window with a border is floating; it is docked for the save and floated again
            ' afterwards.
            Dim ancre As Boolean = Me.FormBorderStyle <> Windows.Forms.FormBorderStyle.None
            If ancre Then position_Click(Me, New EventArgs)
            sauve_zone("la zone")
            If ancre Then position_Click(Me, New EventArgs)

            scrute.Enabled = True
        End If
    End Sub

    Private Sub affiche_zone(pt0 As Point)
       'Affichage de la zone souhaitée, avec la coordonnée pt0 (centre) en mémoire statique
        Dim larg As Integer, haut As Integer

        With Me.ClientSize
            larg = .Width
            haut = .Height
        End With
        Text = "Loupe x" & Str(Math.Round(zoom * 10) / 10) & _
               " (roulette) - Capture " & Str(larg) & "x" & Str(haut) & _
               "px (touche ""S"")"

        If larg > 0 And haut > 0 Then
            ' The captured area is the client size divided by the zoom: 400x300 at zoom 3 gives
            ' 133x100 screen pixels, stretched back to 400x300.
            Dim srcTaille As New Size(CInt(larg / zoom), CInt(haut / zoom))
            Dim srcBmp As New Bitmap(srcTaille.Width, srcTaille.Height)
            Dim srcgrp As Graphics = Graphics.FromImage(srcBmp)
            ' Only the part on the screen is copied: under X, a copy that runs off the screen's edge fails.
            Dim src As New Rectangle(CInt(pt0.X - srcTaille.Width / 2), CInt(pt0.Y - srcTaille.Height / 2), srcTaille.Width, srcTaille.Height)
            Dim vis As Rectangle = Rectangle.Intersect(src, SystemInformation.VirtualScreen)
            ' The destination offset keeps clipped pixels in place: with the cursor at x=10 and
            ' width 133, src.X is CInt(-56.5) = -56, vis.X is 0, so copying starts at x=56 of
            ' srcBmp and its left part stays blank.
            srcgrp.CopyFromScreen(vis.X, vis.Y, vis.X - src.X, vis.Y - src.Y, vis.Size)


            Dim dstBmp As New Bitmap(larg, haut)
            Dim dstgrp As Graphics = Graphics.FromImage(dstBmp)
            dstgrp.DrawImage(srcBmp, 0, 0, larg, haut)
            ' The background gets its own copy, because dstBmp is disposed just below; the copy it
            ' replaces is disposed.
            Dim ancienne As Image = Me.BackgroundImage
            Me.BackgroundImage = dstBmp.Clone
            If ancienne IsNot Nothing Then ancienne.Dispose()

            srcBmp.Dispose()
            dstBmp.Dispose()
            srcgrp.Dispose()
            dstgrp.Dispose()

            ' The pointer image scales with the zoom (72 px square at zoom 3), and its top-left
            ' corner is put at the client centre, where the cursor's magnified position lands.
            If curseur.Checked Then
                pointeur.Width = CInt(24 * zoom)
                pointeur.Height = CInt(24 * zoom)
                pointeur.Left = CInt(larg / 2)
                pointeur.Top = CInt(haut / 2)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the working area of the screen rather than the magnified view, with the same
    ''' dock-then-restore pairing as the S key.
    ''' </summary>
    Private Sub SauveEcran_Click(sender As System.Object, e As System.EventArgs) _
        Handles SauveEcran.Click

        Dim ancre As Boolean = Me.FormBorderStyle <> Windows.Forms.FormBorderStyle.None
        If ancre Then position_Click(Me, New EventArgs)
        sauve_zone("l'écran (sans la barre des tâches)")
        If ancre Then position_Click(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Reached through the dialog's Help button, enabled by ShowHelp; a cancelled quality dialog
    ''' leaves qualite unchanged.
    ''' </summary>
    Private Sub sauvedlg_HelpRequest(sender As System.Object, e As System.EventArgs) _
    Handles sauvedlg.HelpRequest
        qualdlg.reglageq.Value = qualite 'Le Curseur de choix de qualité Jpeg
        If qualdlg.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then qualite = qualdlg.reglageq.Value
    End Sub

    Private Sub sauve_zone(zone As String)
        'Sauvegarde de la zone affichée

        Dim arrCDC() As System.Drawing.Imaging.ImageCodecInfo
        Dim strAdd, strfch As String
        Dim i, defaultindex As Integer
        strAdd = ""
        strfch = ""
        defaultindex = 1

        arrCDC = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders
        ' Each encoder adds a "description (extensions)|pattern" pair; FilterIndex is 1-based, so
        ' a JPEG encoder at position i = 1 gives index 2, and without one the first filter stays
        ' selected.
        For i = 0 To arrCDC.Length - 1
            If arrCDC(i).FormatDescription.ToUpper = "JPEG" Then defaultindex = i + 1
            strAdd = strAdd & "Fichiers " & arrCDC(i).FormatDescription.ToUpper & " (" & _
                      arrCDC(i).FilenameExtension.ToLower & ")|" & arrCDC(i).FilenameExtension & "|"
            strfch = strfch & arrCDC(i).FilenameExtension & ";"
        Next
        If strfch <> "" Then
            strfch = strfch.Substring(0, Len(strfch) - 1) 'Supprimer le dernier ;
        End If

        If strAdd <> "" Then
            ' A last entry joins every encoder's patterns so any encodable file can be picked.
            strAdd = strAdd & "Toute image codable (" & strfch.ToLower & ") |" & strfch
        Else
            strAdd = "Aucun encodeur disponible ! (*.*) |*.*"
        End If

        sauvedlg.Filter = strAdd
        sauvedlg.FilterIndex = defaultindex
        sauvedlg.Title = "Sauvegarde de " & zone & " avec choix du format (et qualité JPG avec Aide)"

        sauvedlg.InitialDirectory = Application.StartupPath & "\SauveZones"

        sauvedlg.ShowHelp = True
        sauvedlg.OverwritePrompt = True

        If sauvedlg.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
            ' The encoder is chosen from the typed file name's extension, not from the selected
            ' filter.
            Dim icn As System.Drawing.Imaging.ImageCodecInfo = encodeur(extension(sauvedlg.FileName))
            Dim EncParmsV As New Imaging.EncoderParameters(1)
            Dim qpr As System.Drawing.Imaging.Encoder
            Dim EncParm As System.Drawing.Imaging.EncoderParameter
            qpr = System.Drawing.Imaging.Encoder.Quality

            ' The 1 to 10 setting maps to quality 10 to 100 in steps of 10, so the initial qualite
            ' of 10 saves at 100; anything else falls back to 50.
            Select Case qualite
                Case 1
                    EncParm = New System.Drawing.Imaging.EncoderParameter(qpr, 10L)
                Case 2
                    EncParm = New System.Drawing.Imaging.EncoderParameter(qpr, 20L)
                Case 3
                    EncParm = New System.Drawing.Imaging.EncoderParameter(qpr, 30L)
                Case 4
                    EncParm = New System.Drawing.Imaging.EncoderParameter(qpr, 40L)
                Case 5
                    EncParm = New System.Drawing.Imaging.EncoderParameter(qpr, 50L)
                Case 6
                    EncParm = New System.Drawing.Imaging.EncoderParameter(qpr, 60L)
                Case 7
                    EncParm = New System.Drawing.Imaging.EncoderParameter(qpr, 70L)
                Case 8
                    EncParm = New System.Drawing.Imaging.EncoderParameter(qpr, 80L)
                Case 9
                    EncParm = New System.Drawing.Imaging.EncoderParameter(qpr, 90L)
                Case 10
                    EncParm = New System.Drawing.Imaging.EncoderParameter(qpr, 100L)
                Case Else
                    EncParm = New System.Drawing.Imaging.EncoderParameter(qpr, 50L)
            End Select
            EncParmsV.Param(0) = EncParm

            ' "la zone" is the text passed only by the S key path, so that path saves the
            ' magnified background; other callers capture the screen.
            If zone = "la zone" Then
                Me.BackgroundImage.Save(sauvedlg.FileName, icn, EncParmsV)
            Else
                ' Blocks the UI thread for one second before the screen is captured.
                Sleep(1000)

                Dim bmp As Bitmap
                Dim grp As Graphics
                ' The working area of the screen containing the primary screen's centre, so the
                ' taskbar is left out of the capture.
                Dim wa As Rectangle = System.Windows.Forms.Screen.GetWorkingArea(New Point(CInt(tailleEcran.Width / 2), CInt(tailleEcran.Height / 2)))
                bmp = New Bitmap(wa.Width, wa.Height)
                grp = Graphics.FromImage(bmp)
                grp.CopyFromScreen(wa.Left, wa.Top, 0, 0, wa.Size)
                bmp.Save(sauvedlg.FileName, icn, EncParmsV)
                grp.Dispose()
                bmp.Dispose()
            End If
        End If


    End Sub
    ''' <summary>
    ''' Returns the first encoder whose extension list contains ext, compared without case.
    ''' </summary>
    Function encodeur(ByVal ext As String) As System.Drawing.Imaging.ImageCodecInfo
        'Donner l'encoder qui supporte une extension
        '(On peut l'adapter pour ne pas confondre TIFF et GIF)
        Dim codecs() As System.Drawing.Imaging.ImageCodecInfo = _
                                System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
        Dim codec As System.Drawing.Imaging.ImageCodecInfo
        Dim Ic As Integer
        ' Fallback when nothing matches is the second encoder in the system's list, read before
        ' the loop.
        codec = codecs(1)
        For Ic = 0 To codecs.Length - 1  'Jpeg par défaut
            ' A substring match: an empty ext makes InStr return 1, so the first encoder is
            ' returned.
            If InStr(codecs(Ic).FilenameExtension.ToUpper, ext.ToUpper) > 0 Then
                Return codecs(Ic)
            End If
        Next
        Return codec
    End Function

    ''' <summary>
    ''' Returns the text after the last dot: "photo.png" has its dot at 6, giving Substring(6, 3) =
    ''' "png"; with no dot the result is empty.
    ''' </summary>
    Function extension(ByVal chemfich As String) As String

        Dim p As Integer

        p = InStrRev(chemfich, ".")
        If p Then
            extension = chemfich.Substring(p, Len(chemfich) - p)
        Else
            extension = ""
        End If

    End Function

    Private Sub position_Click(sender As System.Object, e As System.EventArgs) _
    Handles position.Click
    'Passage de mode flottant à collé à la place de la barre des tâches
        If Me.FormBorderStyle <> Windows.Forms.FormBorderStyle.None Then
            position.BackgroundImage = My.Resources.loupe
            Me.ToolTip1.SetToolTip(position, "Retour à une loupe flottante")
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            Dim ecranw As Rectangle
            Dim ecrantotal As Rectangle
            Dim ancree As Boolean
            ecranw = System.Windows.Forms.Screen.GetWorkingArea(New Point(CInt(tailleEcran.Width / 2), CInt(tailleEcran.Height / 2)))
            ecrantotal = System.Windows.Forms.Screen.GetBounds(New Point(CInt(tailleEcran.Width / 2), CInt(tailleEcran.Height / 2)))

            ancree = False
            ' A working area whose top or bottom differs from the screen bounds by over 10 px
            ' means a horizontal taskbar; the window takes its full width and its height, e.g.
            ' 1920x1080 with a 1040-high working area gives 1920x40 at top 1040.
            If Math.Abs(ecranw.Top - ecrantotal.Top) > 10 Or Math.Abs(ecranw.Bottom - ecrantotal.Bottom) > 10 Then
                ancree = True
                Me.Width = tailleEcran.Width

                Me.Height = tailleEcran.Height - ecranw.Height
                Me.Left = 0
                If Math.Abs(ecranw.Top - ecrantotal.Top) > 10 Then
                    Me.Top = 0
                Else
                    Me.Top = ecranw.Bottom
                End If
            End If

            ' A vertical taskbar instead gives a window as wide as the gap and as tall as the
            ' screen, with the three buttons stacked vertically to fit.
            If Math.Abs(ecranw.Left - ecrantotal.Left) > 10 Or Math.Abs(ecranw.Right - ecrantotal.Right) > 10 Then
                ancree = True
                Me.Width = tailleEcran.Width - ecranw.Width
                Me.Height = tailleEcran.Height
                If Math.Abs(ecranw.Left - ecrantotal.Left) > 10 Then
                    Me.Left = 0
                Else
                    Me.Left = ecranw.Right
                End If
                Me.Top = 0
                SauveEcran.Left = 5
                SauveEcran.Top = 10
                position.Left = 5
                position.Top = 50
                quitter.Left = 5
                quitter.Top = 95
            End If

            ' Si environnement Vista Aero...
            If ancree = False Then
                Me.Width = tailleEcran.Width  'Complot de Vista, avancer dans les réglages GDI pour prendre des largeurs en pourcentage
                Me.Height = 40
                Me.Left = 0
                Me.Top = 0
            End If
        Else
            ' Floating mode puts the buttons back in one row before restoring the border, location
            ' and size saved at Load.
            SauveEcran.Left = 5
            SauveEcran.Top = 5
            position.Left = 50
            position.Top = 5
            quitter.Left = 95
            quitter.Top = 5
            ToolTip1.SetToolTip(position, "Pour ancrer la loupe à la place de la barre des tâches (Régler directement sa place et sa hauteur...)")
            position.BackgroundImage = My.Resources.ancre
            FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            Location = loc0
            Size = taille0
        End If
    End Sub
    Private Sub quitter_Click(sender As System.Object, e As System.EventArgs) _
       Handles quitter.Click
        Me.Close()
    End Sub

    Private Sub MenuContextuel_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) _
        Handles MenuContextuel.Opening
        ' The check mark means the window is currently floating; clicking it toggles through
        ' position_Click.
        flotancre.Checked = (Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable)
    End Sub

    Private Sub Quitterc_Click(sender As System.Object, e As System.EventArgs) _
       Handles Quitterc.Click
        quitter_Click(sender, e)
    End Sub

    Private Sub flotancre_Click(sender As System.Object, e As System.EventArgs) _
       Handles flotancre.Click
        position_Click(sender, New EventArgs)
    End Sub
End Class
