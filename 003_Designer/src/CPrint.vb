''' <summary>
''' Prints a range of a Document's pages through System.Drawing printing, keeping the document, the
''' print job and the next page index in shared fields, so only one job can run at a time.
''' PrintPages sets up the job, can show a dialog, and starts Print. Print then raises pd_PrintPage
''' once per page, and each call draws one page and moves the shared index forward until ToPage is
''' reached.
''' </summary>
Public Class CPrint
    Private Declare Auto Function GetDeviceCaps Lib "gdi32.dll" (ByVal hDC As IntPtr, ByVal nIndex As Integer) As Integer
    Private Shared WithEvents pd As System.Drawing.Printing.PrintDocument
    Private Shared m_currentPrintPageIndex As Integer
    Private Shared m_document As SelvaNex.AceView.Document

    Public Shared Sub PrintPages(ByVal document As SelvaNex.AceView.Document, ByVal nFromPageIndex As Integer, ByVal nToPageIndex As Integer,
                                 ByVal bShowPrintDialog As Boolean)


        Try
            m_document = document
            pd = New System.Drawing.Printing.PrintDocument

            pd.PrinterSettings.Copies = 1
            ' Callers pass zero-based indices, but PrinterSettings pages are one-based, so indices
            ' 0 to 2 become pages 1 to 3.
            pd.PrinterSettings.FromPage = nFromPageIndex + 1
            pd.PrinterSettings.ToPage = nToPageIndex + 1
            ' Setting the minimum and maximum page keeps the dialog's page choice inside the
            ' requested range.
            pd.PrinterSettings.MinimumPage = pd.PrinterSettings.FromPage
            pd.PrinterSettings.MaximumPage = pd.PrinterSettings.ToPage
            pd.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.AllPages


            If bShowPrintDialog Then
                If ShowPrintDialog(pd) = False Then
                    Exit Sub
                End If
            End If

            ' This is read after the dialog, because the user may have changed FromPage there.
            m_currentPrintPageIndex = pd.PrinterSettings.FromPage - 1
            If document.Orientation = SelvaNex.AceView.PageOrientationEnum.Landscape Then
                pd.DefaultPageSettings.Landscape = True
            End If
            pd.Print()

        Catch ex As Exception
            ' With no printer, or a printer that fails, the user is told why.
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
        
    End Sub

    Private Shared Sub pd_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles pd.PrintPage
        Dim offsetX As Double
        Dim offsetY As Double
        GetPrinterOffset(e.Graphics, offsetX, offsetY)
        ' Mono hands every page the same Graphics, the last page's transform still on it.
        e.Graphics.ResetTransform()
        ' A unit stays a hundredth of an inch, as points scaled by 0.72: libgdiplus (Mono) sizes
        ' printed text as if the page unit were points whatever it is.
        e.Graphics.PageUnit = System.Drawing.GraphicsUnit.Point
        e.Graphics.ScaleTransform(0.72F, 0.72F)
        m_document.PrintPage(e.Graphics, m_currentPrintPageIndex, False, offsetX, offsetY)
        m_currentPrintPageIndex += 1
        ' ToPage is one-based and the index is zero-based. With ToPage 3, printing index 2 leaves
        ' the index at 3, so paging stops.
        e.HasMorePages = m_currentPrintPageIndex < pd.PrinterSettings.ToPage
    End Sub

    Private Shared Sub GetPrinterOffset(g As System.Drawing.Graphics, ByRef offsetX As Double, ByRef offsetY As Double)
        Dim hDC As IntPtr = g.GetHdc()
        Dim PhysicalOffsetX As Double = GetDeviceCaps(hDC, 112)
        Dim PhysicalOffsetY As Double = GetDeviceCaps(hDC, 113)
        ' The HDC is released before DpiX is read, since the Graphics can't be used while it is
        ' held.
        g.ReleaseHdc(hDC)

        ' Device pixels become hundredths of an inch, so 50 pixels at 600 dpi gives about 8.33.
        offsetX = PhysicalOffsetX * 100 / g.DpiX
        offsetY = PhysicalOffsetY * 100 / g.DpiY
    End Sub

    Public Shared Function ShowPrintDialog(ByVal pd As System.Drawing.Printing.PrintDocument) As Boolean
        Dim dlg As New System.Windows.Forms.PrintDialog()
        dlg.PrinterSettings = pd.PrinterSettings
        dlg.AllowSomePages = True

        ' The dialog edits pd's own PrinterSettings object, so the user's choices reach the job.
        Return dlg.ShowDialog() = Windows.Forms.DialogResult.OK
    End Function
End Class
