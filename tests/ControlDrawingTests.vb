Imports System.Drawing

''' <summary>
''' The program's own drawn controls, painted into a bitmap as the form paints them.
''' </summary>
Public Class ControlDrawingTests

    <Fact>
    Public Sub GradientFrameSpansItsHeightAfterAResize()
        Using Frame As New ctrlGradientFrame With {.BackColor1 = Color.White, .BackColor2 = Color.Black, .Size = New Size(50, 40)}
            Using Small As New Bitmap(50, 40)
                Frame.DrawToBitmap(Small, Frame.ClientRectangle)
            End Using
            Frame.Size = New Size(50, 200)
            Using Tall As New Bitmap(50, 200)
                Frame.DrawToBitmap(Tall, Frame.ClientRectangle)
                ' 160 of 200 pixels down, the gradient is well past its middle.
                Assert.InRange(CInt(Tall.GetPixel(25, 160).R), 0, 100)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MeterBlocksFollowABarWidthSetAfterSizing()
        Using Meter As New VUMeter_UserCtrl With {.BarWidth = 3, .Size = New Size(186, 18)}
            Meter.BarWidth = 6
            Assert.Equal(31, CInt(GetType(VUMeter_UserCtrl).GetField("TotalBlocks", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Meter)))
        End Using
    End Sub
End Class
