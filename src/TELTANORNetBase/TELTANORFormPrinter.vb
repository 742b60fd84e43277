Imports System.Drawing.Printing

Namespace Global.LorroZo.TELTANORNetBase

    ''' <summary>
    ''' Prints an image of a form, as it stands on the screen, on the default printer.
    ''' </summary>
    Public Class TELTANORFormPrinter

        ''' <summary>
        ''' The form is captured from the screen rather than drawn from its controls, so whatever
        ''' lies over it on screen is printed too; Refresh first lets it finish painting before the
        ''' copy.
        ''' </summary>
        Public Shared Sub PrintForm(ByVal theForm As Form, ByVal fitToPage As Boolean, ByVal landscapeWhenWide As Boolean)
            Dim image As New Bitmap(theForm.Width, theForm.Height)
            theForm.Refresh()
            Using g As Graphics = Graphics.FromImage(image)
                g.CopyFromScreen(theForm.Location, Point.Empty, theForm.Size)
            End Using
            Using document As New PrintDocument
                document.DocumentName = theForm.Text
                ' Landscape is used only when asked for and the capture is wider than tall, e.g.
                ' an 800 x 400 form prints landscape.
                document.DefaultPageSettings.Landscape = landscapeWhenWide AndAlso image.Width > image.Height
                AddHandler document.PrintPage,
                    Sub(sender As Object, e As PrintPageEventArgs)
                        Dim area As Rectangle = e.MarginBounds
                        ' With fitToPage, the smaller ratio keeps the aspect: margins of 650 x 900
                        ' and an 800 x 400 image give min(0.8125, 2.25), so it is drawn at 650 x
                        ' 325. Without it, the image is drawn at full size from the top-left
                        ' margin.
                        Dim scale As Double = If(fitToPage, Math.Min(area.Width / image.Width, area.Height / image.Height), 1.0)
                        e.Graphics.DrawImage(image, area.Left, area.Top, CInt(image.Width * scale), CInt(image.Height * scale))
                        e.HasMorePages = False
                    End Sub
                document.Print()
            End Using
            ' Print raises PrintPage before it returns, so the bitmap is disposed only after the
            ' handler has drawn it.
            image.Dispose()
        End Sub

    End Class

End Namespace
