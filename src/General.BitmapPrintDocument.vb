Option Explicit On

Imports System.Drawing.Printing

Namespace General

    ''' <summary>
    ''' The program's print documents. Under Mono, libgdiplus places text on a printer's page 100/72 too far
    ''' out while a layout rectangle's clip stays where it was, so a printed list keeps little but its lines.
    ''' There each page is drawn on a bitmap at the printer's resolution and the bitmap is printed; elsewhere
    ''' the pages are drawn on the printer directly.
    ''' </summary>
    Public Class BitmapPrintDocument
        Inherits PrintDocument

        Private Shared ReadOnly OnMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing

        Protected Overrides Sub OnPrintPage(ByVal e As PrintPageEventArgs)
            If Not OnMono Then
                MyBase.OnPrintPage(e)
                Return
            End If
            ' Page coordinates are 1/100 inch, as on the printer; Mono gives a landscape page's bounds upright.
            Dim scale As Single = e.Graphics.DpiX / 100
            Dim bounds As Rectangle = e.PageBounds
            If e.PageSettings.Landscape AndAlso bounds.Height > bounds.Width Then bounds = New Rectangle(0, 0, bounds.Height, bounds.Width)
            Using bmp As New Bitmap(CInt(bounds.Width * scale), CInt(bounds.Height * scale)), g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.ScaleTransform(scale, scale)
                Dim page As New PrintPageEventArgs(g, e.MarginBounds, bounds, e.PageSettings)
                MyBase.OnPrintPage(page)
                e.Graphics.DrawImage(bmp, bounds)
                e.HasMorePages = page.HasMorePages
                e.Cancel = page.Cancel
            End Using
        End Sub

    End Class

End Namespace
