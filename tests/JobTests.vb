<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>One test for each job of the program.</summary>
Public Class JobTests

    <Fact>
    Public Sub StartOpensTheFloatingLoupe()
        ' Each check runs through Run, which calls Form.Invoke, so the form and its controls are
        ' read on the thread that created them.
        Using p As New Program()
            p.Run(Sub()
                      Assert.Equal(FormBorderStyle.Sizable, p.Form.FormBorderStyle)
                      Assert.Equal(New Size(390, 69), p.Form.ClientSize)
                      Assert.Equal(Color.LemonChiffon, p.Form.BackColor)
                      Assert.NotNull(p.Form.Icon)
                      ' The three buttons of the loupe must each show a picture as their
                      ' background.
                      For Each button In {p.Form.SauveEcran, p.Form.position, p.Form.quitter}
                          Assert.NotNull(button.BackgroundImage)
                      Next
                      ' Only the start of the title is fixed at start; the part after the dash
                      ' names the capture once the pointer has moved.
                      Assert.StartsWith("Loupe x 3 (roulette) - ", p.Form.Text)
                  End Sub)
            ' The system menu has lost its last two entries: seven less two.
            Dim getSystemMenu = GetType(CroixSyst).GetMethod("GetSystemMenu", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
            ' The handle is read on the form's thread and passed as an Int32, with False, to the
            ' method of CroixSyst that is not public and so is reached through reflection.
            Dim hmenu = getSystemMenu.Invoke(Nothing, New Object() {p.Run(Function() p.Form.Handle.ToInt32), False})
            Assert.Equal(5, CroixSyst.GetMenuItemCount(CInt(hmenu)))
        End Using
    End Sub

    <Fact>
    Public Sub MagnifiesWhatIsUnderThePointer()
        Using p As New Program()
            ' Mono can lose every paint of a window opened just after a first start: it is opened again until it paints.
            Dim red As Form
            ' Any Paint of the red window sets this event, so Wait below tells whether the window
            ' has been drawn at least once.
            Dim painted As New ManualResetEventSlim()
            Do
                red = p.Run(Function()
                                Dim f As New Form With {.FormBorderStyle = FormBorderStyle.None, .BackColor = Color.Red,
                                                        .StartPosition = FormStartPosition.Manual, .Bounds = New Rectangle(100, 100, 200, 200)}
                                AddHandler f.Paint, Sub() painted.Set()
                                f.Show()
                                Return f
                            End Function)
                ' Wait gives False after two seconds with no paint, and the window is then closed
                ' so that a fresh one can be opened.
                If painted.Wait(2000) Then Exit Do
                p.Run(AddressOf red.Close)
            Loop
            ' The red window ends at x = 300: the 130 px taken around x = 280 start at 215, so red fills the
            ' first (300 - 215) x 3 = 255 px of the loupe.
            p.Pointer(280, 200)
            p.Run(Sub()
                      ' The size in the title is the loupe's client size, 390 x 69, as checked at
                      ' start.
                      Assert.Equal("Loupe x 3 (roulette) - Capture  390x 69px (touche ""S"")", p.Form.Text)
                      Dim image = DirectCast(p.Form.BackgroundImage, Bitmap)
                      ' Pixel 240 lies inside the first 255 red pixels and pixel 270 lies past
                      ' them; row 34 is the middle of the 69 rows.
                      Assert.Equal(Color.Red.ToArgb(), image.GetPixel(240, 34).ToArgb())
                      Assert.NotEqual(Color.Red.ToArgb(), image.GetPixel(270, 34).ToArgb())
                      ' While the pointer is outside the loupe, the capture button stays hidden.
                      Assert.False(p.Form.SauveEcran.Visible)
                      ' The red window is closed on its own thread, so it is gone before the
                      ' pointer moves again.
                      red.Close()
                  End Sub)
            ' Once the pointer is over the loupe, all three buttons show.
            p.PointerInside()
            Assert.True(p.Run(Function() p.Form.SauveEcran.Visible AndAlso p.Form.position.Visible AndAlso p.Form.quitter.Visible))
            ' The next tick's image takes the place of this one, which is disposed.
            Dim last = p.Run(Function() p.Form.BackgroundImage)
            p.Pointer(20, 20)
            ' Reading Width of a disposed Bitmap throws ArgumentException, which proves that the
            ' earlier image was released.
            Assert.Throws(Of ArgumentException)(Function() last.Width)
        End Using
    End Sub

    <Fact>
    Public Sub WheelZoomsOutsideAndResizesInside()
        Using p As New Program()
            ' The pointer is put away from the loupe, so the wheel changes the zoom and not the
            ' size.
            p.Pointer(10, 10)
            p.Run(Sub() Wheel(p.Form, 1))
            ' One notch from the starting zoom of 3 gives 3.1: each notch adds one tenth.
            Assert.StartsWith("Loupe x 3.1 ", p.Run(Function() p.Form.Text))
            p.PointerInside()
            Dim before = p.Run(Function() p.Form.Size)
            p.Run(Sub() Wheel(p.Form, 1))
            Dim after = p.Run(Function() p.Form.Size)
            ' Over the loupe, each notch adds one pixel of height, and the width follows so that
            ' the ratio of the sides is kept.
            Assert.Equal(before.Height + 1, after.Height)
            ' CInt rounds to the nearest integer, and to even on halves, as the width must do
            ' here.
            Assert.Equal(CInt(before.Width / before.Height * after.Height), after.Width)
        End Using
    End Sub

    <Fact>
    Public Sub SKeySavesTheZoneInTheFormatOfTheExtension()
        Using p As New Program()
            Dim floating = p.Run(Function() p.Form.Bounds)
            p.Pointer(10, 10)
            ' The key is held down until the save dialog is open and is released only then.
            Program.Xdotool("keydown s")
            Program.Dialog(Of Form)()
            Program.Xdotool("keyup s")
            p.Run(Sub()
                      ' While the save dialog is open, the form has no border.
                      Assert.Equal(FormBorderStyle.None, p.Form.FormBorderStyle)
                      Dim encoders = Imaging.ImageCodecInfo.GetImageEncoders()
                      For Each encoder In encoders
                          ' There is one filter entry per encoder: its description with the
                          ' lowercased patterns, then the patterns as the encoder gives them.
                          Assert.Contains("Fichiers " & encoder.FormatDescription & " (" & encoder.FilenameExtension.ToLower & ")|" & encoder.FilenameExtension & "|", p.Form.sauvedlg.Filter)
                      Next
                      ' The last entry is the one that covers every format that can be encoded.
                      Assert.Contains("|Toute image codable (", p.Form.sauvedlg.Filter)
                      ' FilterIndex counts from 1, so the entry chosen by default is the JPEG
                      ' encoder, found at FilterIndex - 1.
                      Assert.Equal("JPEG", encoders(p.Form.sauvedlg.FilterIndex - 1).FormatDescription)
                  End Sub)
            ' The JPEG filter is still selected, but the name ends in .png, and the file is
            ' written as PNG: the extension picks the format.
            Using saved = Image.FromFile(p.SaveAs("zone.png"))
                Assert.Equal(Imaging.ImageFormat.Png, saved.RawFormat)
                Assert.Equal(New Size(390, 69), saved.Size)
            End Using
            ' Once the file is saved, the loupe is back in the place where it floated before.
            Assert.Equal(floating, p.Run(Function() p.Form.Bounds))
        End Using
    End Sub

    <Fact>
    Public Sub ScreenButtonSavesTheWorkingAreaAfterASecond()
        Using p As New Program()
            p.PointerInside()
            ' Click posts the press without waiting, because the button opens a modal save dialog
            ' that would otherwise block this thread.
            p.Click(AddressOf p.Form.SauveEcran.PerformClick)
            Dim clock = Stopwatch.StartNew()
            Using saved = Image.FromFile(p.SaveAs("ecran.bmp"))
                ' The clock starts when the click is posted, and SaveAs returns only once the file
                ' has content, so the time measured covers the whole delay.
                Assert.True(clock.ElapsedMilliseconds >= 1000)
                Assert.Equal(Imaging.ImageFormat.Bmp, saved.RawFormat)
                ' The image is the size of the screen's working area, not of the whole screen.
                Assert.Equal(p.Run(Function() Screen.PrimaryScreen.WorkingArea.Size), saved.Size)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub HelpSetsTheJpegQuality()
        Using p As New Program()
            p.PointerInside()
            p.Click(AddressOf p.Form.SauveEcran.PerformClick)
            ' Pressing Help in the save dialog opens the quality dialog.
            Dim quality = QualityDialog()
            quality.Invoke(Sub()
                               ' The quality starts at 10, the top of the slider.
                               Assert.Equal(10, quality.reglageq.Value)
                               ' Setting the value alone does not update the label; the Scroll
                               ' raised by Slide does.
                               Slide(quality, 3)
                               Assert.Equal("Qualité de sauvegarde Jpeg :  3 / 10", quality.infq.Text)
                           End Sub)
            ' OK keeps the new quality, which the JPEG saved next must use.
            Close(quality, quality.OK_Button)
            ' libjpeg scales the first entry of its luminance table, 16, by 5000 / 30 percent.
            Assert.Equal(27, FirstQuantizer(p.SaveAs("q.jpg")))
        End Using
    End Sub

    <Fact>
    Public Sub AnchorDocksAndFloatsBack()
        Using p As New Program()
            Dim floating = p.Run(Function() p.Form.Bounds)
            p.PointerInside()
            p.Run(Sub() p.Form.position.PerformClick())
            p.Run(Sub()
                      Assert.Equal(FormBorderStyle.None, p.Form.FormBorderStyle)
                      ' Docked, the loupe becomes a strip 40 pixels high along the top of the
                      ' screen, as wide as the screen.
                      Assert.Equal(New Rectangle(0, 0, Screen.PrimaryScreen.Bounds.Width, 40), p.Form.Bounds)
                      Assert.Equal("Retour à une loupe flottante", p.Form.ToolTip1.GetToolTip(p.Form.position))
                      ' The float or anchor item of the context menu is unchecked while the loupe
                      ' is docked.
                      Assert.False(MenuChecked(p.Form))
                      ' Pressing that menu item undoes the docking, and the border, the bounds and
                      ' the tooltip come back.
                      p.Form.flotancre.PerformClick()
                      Assert.Equal(FormBorderStyle.Sizable, p.Form.FormBorderStyle)
                      Assert.Equal(floating, p.Form.Bounds)
                      Assert.StartsWith("Pour ancrer", p.Form.ToolTip1.GetToolTip(p.Form.position))
                      Assert.True(MenuChecked(p.Form))
                  End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub PointerShowsInTheLoupe()
        Using p As New Program()
            p.Pointer(10, 10)
            ' The curseur button turns on the drawing of the pointer inside the loupe.
            p.Run(Sub() p.Form.curseur.PerformClick())
            p.Pointer(20, 20)
            p.Run(Sub()
                      Assert.True(p.Form.pointeur.Visible)
                      ' The top left corner of the pointer picture is at the loupe's center: 390 /
                      ' 2 = 195 and 69 \ 2 = 34.
                      Assert.Equal(New Rectangle(195, 34, 72, 72), p.Form.pointeur.Bounds)
                      ' A second press turns the drawing off, and the next tick then hides the
                      ' picture.
                      p.Form.curseur.PerformClick()
                  End Sub)
            p.Pointer(30, 30)
            Assert.False(p.Run(Function() p.Form.pointeur.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub QuitClosesTheProgram()
        Using p As New Program()
            ' A real click, which the timer's tick takes in through DoEvents.
            Dim quitter = p.Run(Function() p.Form.RectangleToScreen(p.Form.quitter.Bounds))
            ' The point clicked is 20 pixels right of and 18 pixels below the top left corner of
            ' the button, on the screen.
            p.Pointer(quitter.Left + 20, quitter.Top + 18)
            Program.Xdotool("click 1")
            ' Ended waits up to ten seconds for the entry point to return.
            Assert.True(p.Ended())
            Assert.True(p.Form.IsDisposed)
            ' The timer has stopped, so no tick runs on the disposed form.
            Assert.False(p.Form.scrute.Enabled)
        End Using
    End Sub

    ''' <summary>Turns the mouse wheel by a number of notches over the loupe.</summary>
    Friend Shared Sub Wheel(form As Form, notches As Integer)
        ' OnMouseWheel is protected, so it is reached through reflection and called once per notch
        ' with a delta of plus or minus 120; zero notches calls nothing.
        Dim onMouseWheel = GetType(Control).GetMethod("OnMouseWheel", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For i = 1 To Math.Abs(notches)
            onMouseWheel.Invoke(form, New Object() {New MouseEventArgs(MouseButtons.None, 0, 0, 0, 120 * Math.Sign(notches))})
        Next
    End Sub

    ''' <summary>Presses the Help button of the open save dialog; gives the quality dialog that it opens.</summary>
    Friend Shared Function QualityDialog() As Global.SelriVio.qualdlg
        Dim dlg = Program.Dialog(Of Form)()
        ' BeginInvoke runs the press on the dialog's thread without blocking, since it opens a
        ' second modal dialog that keeps that thread busy.
        dlg.BeginInvoke(New Action(Sub() Program.Press(dlg, "Help")))
        Return Program.Dialog(Of Global.SelriVio.qualdlg)()
    End Function

    ''' <summary>Presses a button of the quality dialog; returns once the dialog is gone.</summary>
    Friend Shared Sub Close(quality As Global.SelriVio.qualdlg, button As Button)
        quality.BeginInvoke(New Action(AddressOf button.PerformClick))
        ' The test polls Visible, because the press was only posted to the dialog's thread.
        Program.WaitFor(Function() Not quality.Visible)
    End Sub

    ''' <summary>Moves the quality slider as a drag does.</summary>
    Friend Shared Sub Slide(quality As Global.SelriVio.qualdlg, value As Integer)
        quality.reglageq.Value = value
        ' OnScroll raises the Scroll event, which setting Value does not raise.
        GetType(TrackBar).GetMethod("OnScroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(quality.reglageq, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>The first entry of the first quantization table of a JPEG file, of 8 or 16 bits.</summary>
    Friend Shared Function FirstQuantizer(file As String) As Integer
        Dim data = IO.File.ReadAllBytes(file)
        For i = 0 To data.Length - 7
            ' FF DB marks a quantization table; after the two length bytes, a high nibble of 0 in
            ' the next byte means 8-bit entries, and otherwise each entry is 16 bits, high byte
            ' first.
            If data(i) = &HFF AndAlso data(i + 1) = &HDB Then Return If(data(i + 4) >> 4 = 0, data(i + 5), data(i + 5) * 256 + data(i + 6))
        Next
        ' If the file holds no such marker, the result is -1.
        Return -1
    End Function

    Private Shared Function MenuChecked(form As Global.SelriVio.SelriVio) As Boolean
        ' The check mark is read while the context menu is shown, and the menu is closed
        ' afterwards.
        form.MenuContextuel.Show(form, Point.Empty)
        Dim result = form.flotancre.Checked
        form.MenuContextuel.Close()
        Return result
    End Function
End Class
