''' <summary>The rules that the jobs rest on.</summary>
Public Class RuleTests

    <Fact>
    Public Sub ZoomIsHeldBetweenPoint3And10()
        Using p As New Program()
            p.Pointer(10, 10)
            ' A hundred notches of one tenth from 3 would go far past 10, so a title of x 10 shows
            ' the upper bound holding.
            p.Run(Sub() JobTests.Wheel(p.Form, 100))
            Assert.StartsWith("Loupe x 10 ", p.Run(Function() p.Form.Text))
            p.Run(Sub() JobTests.Wheel(p.Form, -200))
            ' Two hundred notches down stop at .3; the title writes the value with no leading
            ' zero.
            Assert.StartsWith("Loupe x .3 ", p.Run(Function() p.Form.Text))
        End Using
    End Sub

    <Fact>
    Public Sub ExtensionOfAPathAndItsEncoder()
        Using p As New Program()
            ' Only the file name's extension counts here, so the dot in the folder a.b is not
            ' taken.
            Assert.Equal("jpeg", p.Form.extension("/tmp/a.b/image.jpeg"))
            ' A name with no dot gives an empty extension.
            Assert.Equal("", p.Form.extension("image"))
            ' The extension tif finds the TIFF encoder.
            Assert.Equal("TIFF", p.Form.encodeur("tif").FormatDescription)
            ' No encoder knows the extension: the one at index 1.
            Assert.Equal(Imaging.ImageCodecInfo.GetImageEncoders()(1).Clsid, p.Form.encodeur("xyz").Clsid)
        End Using
    End Sub

    <Fact>
    Public Sub AnnulerKeepsTheQuality()
        Using p As New Program()
            p.PointerInside()
            p.Click(AddressOf p.Form.SauveEcran.PerformClick)
            Dim quality = JobTests.QualityDialog()
            ' The slider is moved to 1 and the dialog is then cancelled, so the change must be
            ' dropped.
            quality.Invoke(Sub() JobTests.Slide(quality, 1))
            JobTests.Close(quality, quality.Cancel_Button)
            ' Opened again, the label reads the kept quality, as the slider does.
            quality = JobTests.QualityDialog()
            quality.Invoke(Sub() Assert.Equal("Qualité de sauvegarde Jpeg :  10 / 10", quality.infq.Text))
            JobTests.Close(quality, quality.Cancel_Button)
            ' Still quality 100, whose tables hold only ones; 1 would have given 10, and 80 there.
            Assert.Equal(1, JobTests.FirstQuantizer(p.SaveAs("q.jpg")))
        End Using
    End Sub

    <Fact>
    Public Sub DocksInPlaceOfABottomOrSideTaskbarAndFloatsBack()
        Using p As New Program()
            Dim floating = p.Run(Function() p.Form.Bounds)
            p.PointerInside()
            p.Run(Sub()
                      Dim screen = Windows.Forms.Screen.PrimaryScreen
                      Dim full = screen.Bounds
                      ' The taskbar as the screen reports it: a working area that leaves it out.
                      Dim workarea = GetType(Screen).GetField("workarea", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                      Dim before = workarea.GetValue(screen)
                      Try
                          ' A taskbar 40 pixels high along the bottom makes the loupe dock along
                          ' the bottom edge, in its place.
                          workarea.SetValue(screen, New Rectangle(0, 0, full.Width, full.Height - 40))
                          p.Form.position.PerformClick()
                          Assert.Equal(New Rectangle(0, full.Height - 40, full.Width, 40), p.Form.Bounds)
                          p.Form.flotancre.PerformClick()
                          Assert.Equal(floating, p.Form.Bounds)

                          ' A taskbar 60 pixels wide on the left makes the loupe dock as a column
                          ' of that width.
                          workarea.SetValue(screen, New Rectangle(60, 0, full.Width - 60, full.Height))
                          p.Form.position.PerformClick()
                          Assert.Equal(New Rectangle(0, 0, 60, full.Height), p.Form.Bounds)
                          ' In the column, the position button moves to a place lower down, and it
                          ' goes back to its place across once the loupe floats again.
                          Assert.Equal(New Point(5, 50), p.Form.position.Location)
                          p.Form.flotancre.PerformClick()
                          Assert.Equal(floating, p.Form.Bounds)
                          Assert.Equal(New Point(50, 5), p.Form.position.Location)
                      Finally
                          ' The field is always set back, because every test shares this one
                          ' Screen through the single UI thread.
                          workarea.SetValue(screen, before)
                      End Try
                  End Sub)
        End Using
    End Sub
End Class
