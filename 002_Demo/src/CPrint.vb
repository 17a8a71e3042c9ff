' Prints a range of pages of an AceView Document through a PrintDocument, optionally after showing
' a print dialog. PrintPages keeps the document and the PrintDocument in shared fields, and Print
' then raises PrintPage once per page. The handler draws the page at the shared index, advances
' the index and stops after ToPage. GetPrinterOffset supplies each page with the printer's
' physical offset.
Imports SelvaNex.AceView
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Windows.Forms

Public Class CPrint
    Private Shared WithEvents pd As PrintDocument
    Private Shared m_currentPrintPageIndex As Integer
    Private Shared m_document As Document

    Public Shared Sub PrintPages(ByVal document As Document, ByVal nFromPageIndex As Integer, ByVal nToPageIndex As Integer, ByVal bShowPrintDialog As Boolean)
        Try
            m_document = document
            pd = New PrintDocument()
            pd.PrinterSettings.Copies = 1
            pd.PrinterSettings.FromPage = nFromPageIndex + 1
            pd.PrinterSettings.ToPage = nToPageIndex + 1
            ' Setting the minimum and maximum to the requested range keeps the dialog's page
            ' choices inside it.
            pd.PrinterSettings.MinimumPage = pd.PrinterSettings.FromPage
            pd.PrinterSettings.MaximumPage = pd.PrinterSettings.ToPage
            pd.PrinterSettings.PrintRange = PrintRange.AllPages

            If bShowPrintDialog Then
                If Not ShowPrintDialog(pd) Then Return
            End If

            ' This is read after the dialog, so a FromPage the user picks there becomes the
            ' starting page; subtracting one turns the one-based page number back into a
            ' zero-based index.
            m_currentPrintPageIndex = pd.PrinterSettings.FromPage - 1

            If document.Orientation = PageOrientationEnum.Landscape Then
                pd.DefaultPageSettings.Landscape = True
            End If

            pd.Print()
        Catch ex As Exception
            ' With no printer, or a printer that fails, the user is told why.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Shared Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles pd.PrintPage
        Dim offsetX, offsetY As Double
        GetPrinterOffset(e.Graphics, offsetX, offsetY)
        ' Mono hands every page the same Graphics, the last page's transform still on it.
        e.Graphics.ResetTransform()
        ' A unit stays a hundredth of an inch, as points scaled by 0.72: libgdiplus (Mono) sizes
        ' printed text as if the page unit were points whatever it is.
        e.Graphics.PageUnit = GraphicsUnit.Point
        e.Graphics.ScaleTransform(0.72F, 0.72F)
        m_document.PrintPage(e.Graphics, m_currentPrintPageIndex, False, offsetX, offsetY)
        m_currentPrintPageIndex += 1
        ' The index is zero-based and ToPage is one-based; for pages 1 to 3, the index is 3 after
        ' the third page, which is not below 3, so printing ends.
        e.HasMorePages = m_currentPrintPageIndex < pd.PrinterSettings.ToPage
    End Sub

    Private Declare Auto Function GetDeviceCaps Lib "gdi32.dll" (ByVal hDC As IntPtr, ByVal nIndex As Integer) As Integer

    Private Shared Sub GetPrinterOffset(ByVal g As Graphics, ByRef offsetX As Double, ByRef offsetY As Double)
        Dim hdc As IntPtr = g.GetHdc()
        Dim PHYSICALOFFSETX As Double = GetDeviceCaps(hdc, 112)
        Dim PHYSICALOFFSETY As Double = GetDeviceCaps(hdc, 113)
        g.ReleaseHdc(hdc)
        ' Device pixels become hundredths of an inch, so an offset of 60 pixels at 600 dpi gives
        ' 10.
        offsetX = PHYSICALOFFSETX * 100 / g.DpiX
        offsetY = PHYSICALOFFSETY * 100 / g.DpiY
    End Sub

    Public Shared Function ShowPrintDialog(ByVal pd As PrintDocument) As Boolean
        Dim dlg As New PrintDialog
        dlg.PrinterSettings = pd.PrinterSettings
        dlg.AllowSomePages = True
        Return dlg.ShowDialog() = DialogResult.OK
    End Function
End Class
