' Builds a one-page circulation report into an AceView Document, shows it in Viewer1 and lets the
' user zoom, change page, print or save it as a script. On load, the document is created and bound
' to the viewer, then drawn, and only then is the page list filled, so PageCount already counts
' the drawn pages. DrawPages lays content out top-down with a running y coordinate, dY, which it
' moves down by the height (H) or bottom edge (Y2) of each object it has just drawn. Positions use
' units where INCH is 100. DrawHorzBarGraph turns four parallel collections into a bar chart at
' the foot of the page.
Imports SelvaNex.AceView

Public Class frmReport
    Inherits System.Windows.Forms.Form
    Private WithEvents Document1 As Document

    Const INCH As Double = 100

    ''' <summary>
    ''' Writes the whole document as a script file in the folder above the application's base
    ''' directory, then shows the path.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim strFile As String = System.AppDomain.CurrentDomain.BaseDirectory & "\..\report1.txt"
        Document1.SaveScript(strFile)
        MsgBox("Save as document script file to " & strFile)
    End Sub

    Private Sub frmReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The order matters: SetDocument needs Document1 to exist, and UpdatePageCombox needs
        ' DrawPages to have run first, or it would list no pages.
        Me.Cursor = Cursors.WaitCursor
        InitializeUI()
        Document1 = New Document
        Viewer1.SetDocument(Document1)
        DrawPages()
        UpdatePageCombox(0)
        Viewer1.Zoom = 60
        Viewer1.Preview()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub InitializeUI()
        ' DropDownList stops free typing, so the zoom handler's CDbl only ever gets one of the
        ' numeric strings added below.
        cboZoom.DropDownStyle = ComboBoxStyle.DropDownList
        cboZoom.Items.Clear()
        cboZoom.Items.Add("60")
        cboZoom.Items.Add("80")
        cboZoom.Items.Add("100")
        cboZoom.Items.Add("150")
        cboZoom.Items.Add("200")
        cboZoom.Items.Add("250")
        ' Setting the index raises cboZoom_SelectedIndexChanged with item "60".
        cboZoom.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Item i holds page number i + 1, so the list index equals the zero-based PageIndex. With zero
    ''' pages, no selection is made. selectIndex must be less than PageCount.
    ''' </summary>
    Private Sub UpdatePageCombox(ByVal selectIndex As Integer)
        cboPage.Items.Clear()
        cboPage.DropDownStyle = ComboBoxStyle.DropDownList
        Dim i As Integer
        For i = 0 To Document1.PageCount - 1
            cboPage.Items.Add(i + 1)
        Next
        If cboPage.Items.Count > 0 Then
            cboPage.SelectedIndex = selectIndex
        End If
    End Sub

    Private Sub cboZoom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboZoom.SelectedIndexChanged
        ' For example, the item "150" becomes 150.0, which is passed straight to Viewer1.Zoom.
        Dim strItem As String = CType(cboZoom.SelectedItem, String)
        Viewer1.Zoom = CDbl(strItem)
        Viewer1.Preview()
    End Sub

    Private Sub cboPage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPage.SelectedIndexChanged
        ' This guard skips the work when the selection already matches the shown page. That is the
        ' case for the first selection of index 0, because DrawPages leaves PageIndex at 0.
        If cboPage.SelectedIndex = Document1.PageIndex Then Return
        Me.Cursor = Cursors.WaitCursor
        ' The current page is stored before PageIndex changes, so the page being left goes through
        ' StorePage just as DrawPages ends with it.
        Document1.StorePage()

        Document1.PageIndex = cboPage.SelectedIndex
        Viewer1.Preview()

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' The range 0 to PageCount - 1 covers every page in the document.
        CPrint.PrintPages(Document1, 0, Document1.PageCount - 1, True)
    End Sub

    Private Sub DrawPages()

        ' This is the length of the thick top rule, drawn from dX.
        Const textWidth As Double = 720
        Dim obj As CObject
        Dim dX, dY, textHeight As Double

        Document1.PageIndex = 0

        dX = 0
        dY = 0

        Dim s As String
        s = "CONSUMER"
        obj = Document1.DrawString(dX, dY, s, "FontSize=18;FontBold=1")
        s = "CIRCULATION STATEMENT"
        Document1.DrawString(300, dY, s, "FontSize=18")

        s = "FOR THE 6 MONTH PERIOD ENDED DECEMBER 2005"
        Document1.DrawString(300, dY + 35, s, "FontSize=8")

        ' "CONSUMER" was drawn at y 0, so its Y2 is its own height. This moves dY just below that
        ' first line, which the strings at x 300 share.
        dY += obj.Y2

        s = "MAGAZINE"
        obj = Document1.DrawString(dX, dY, s, "FontSize=18;FontBold=1")

        ' The height of one 18-point line is kept as the spacing unit for later gaps.
        textHeight = obj.H

        dY += 1.4 * obj.H
        Document1.DrawLine(dX, dY, dX + textWidth, dY, "PenWidth=6")
        ' This vertical divider at x 200 splits the page into a left column of width 200 and a
        ' right column that starts at 2.2 * INCH, which is 220.
        Document1.DrawLine(200, dY, 200, dY + 400, "PenWidth=3")

        ' This position is saved so the right column can start again just below the rule once the
        ' left column is finished.
        Dim topRuleY As Double = dY
        dY += 0.5 * textHeight
        obj = Document1.DrawString(dX, dY, "TAF", "FontSize=40")
        dY += 1.0 * obj.H
        obj = Document1.DrawString(dX, dY, "Strategic International Inc", "FontSize=10")

        s = "270 Taylor Avenue" & vbCrLf
        s += "New York, NY 10016" & vbCrLf
        s += "(212) 776-1278" & vbCrLf
        s += "FAX (212) 776-1256"

        dY += 1.2 * obj.H
        obj = Document1.DrawText(dX, dY, 200, s, "FontSize=9")

        dY += obj.H

        Dim y1 As Double = dY + 50
        ' The red caption sits at x 110, just right of the 100-wide image drawn at dX, and 50
        ' units below the image's top.
        obj = Document1.DrawText(1.1 * INCH, y1 + 50, 200, "STRATEGIC" & vbCrLf & "ALLIANCE", "FontSize=9;TextColor=RGB(255,0,0);FontBold=1")
        Document1.DrawImage(dX, y1, 100, 100, "FileName=" & System.AppDomain.CurrentDomain.BaseDirectory & "\..\graph09.bmp", "KeepAspectRatio=1")

        s = """This form, the rules and the procedures for the reporting of circulation "
        s += "information are common to all circulation statements issued by TAF and CCAB"""

        ' This places the quoted note 20 units below the 100-high image that starts at y1.
        dY = y1 + 120

        obj = Document1.DrawText(dX, dY, 200, s, "FontSize=7;LineSpace=1")

        dY = topRuleY + 10

        obj = Document1.DrawString(2.2 * INCH, dY, "VISUAL PROGRAMMING", "FontSize=30;FontBold=1")
        dY += obj.H
        obj = Document1.DrawText(2.2 * INCH, dY, 500, "A Programmer's Journal", _
                                            "FontSize=18;FontBold=1;ObjectMarginVert=10" _
                                            & ";FillColor=RGB(255, 255, 0);FillOn=1;BorderOn=1" _
                                            & ";Align=1;PenWidth=3")

        s = "Maple Technical Publications" & vbCrLf
        s += "1209 Charlie Ave." & vbCrLf
        s += "Palo Alto, CA 94301" & vbCrLf
        s += "Tel: (415) 811-7200" & vbCrLf
        s += "Fax: (415) 811-7201" & vbCrLf
        dY += obj.H + 0.3 * textHeight
        obj = Document1.DrawText(2.2 * INCH, dY, 300, s, "FontSize=10")

        s = "Official Publication of: None" & vbCrLf
        s += "Established: 2006" & vbCrLf
        s += "Issues Per Year: 12" & vbCrLf
        ' The return value is not kept, so obj still refers to the address block, and the next
        ' step moves dY by that block's height.
        Document1.DrawText(dX + 500, dY, 200, s, "FontSize=10;Align=2")

        dY += obj.H + 5

        obj = Document1.DrawString(2.2 * INCH, dY, "PURPOSE", "FontSize=11;FontBold=1")

        s = "The TAF Strtegic International Consumer Audit verifies the circulation data of special interest publications that "
        s += "serve a defined audience. Its primary objective is to assist publishers in communicating circulation "
        s += "and marketing information in auditable terms, enabling media planners to accurately evaluate the precise "
        s += "number of recipients, place and method of copy distribution and specific information about recipients in "
        s += "the consumer market. No attempt has been made to rank the information contained in this report in order "
        s += "of importance, since TAF Strategic International believes this is a judegment which must be made by the user of the "
        s += "report."

        dY += obj.H
        ' Each section uses the same pattern: a bold heading at 2.2 inches, then body text
        ' indented to 2.3 inches, 480 wide. dY moves down by each object's height.
        obj = Document1.DrawText(2.3 * INCH, dY, 480, s, "FontSize=7;LineSpace=0.8")

        dY += obj.H + 10

        obj = Document1.DrawString(2.2 * INCH, dY, "MARKET SERVED", "FontSize=11;FontBold=1")

        s = "VISUAL PROGRAMMING JOURNAL serves professional software developers working in the Windows environment " _
            & "and using the visual programming tools such as Visual Basic and Visual C++."

        dY += obj.H
        obj = Document1.DrawText(2.3 * INCH, dY, 480, s, "FontSize=7;LineSpace=0.8")

        dY += obj.H + 10

        obj = Document1.DrawString(2.2 * INCH, dY, "STATEMENT OF CIRCULATION", "FontSize=11;FontBold=1")

        s = "Copies are addressed to individual paid subscribers and mailed Second Class U.S. Postal Permit. "
        s += "Also qualified are copies purchased in bulk for redistribution and single copies "
        s += "purchased through newstands. Also qualified are non-paid subscribers who recently purchased "
        s += "Visual Basic or Visual C++ Profesional Edtion. Bulk copies are audited only to the point of redistribution, "
        s += "not to the end recipients."

        dY += obj.H
        obj = Document1.DrawText(2.3 * INCH, dY, 480, s, "FontSize=7;LineSpace=0.8")

        s = "AVERAGE QUALIFIED CIRCULATION BREAKOUT FOR PERIOD"
        dY += obj.H + 20
        Document1.PenWidth = 1.0
        ' A single 700-wide header cell spans the full table, from x 0 to 700.
        obj = Document1.DrawTableRow(dX, dY, s, "TableFormat=" & CStr(700), _
                        "FontSize=12;FontBold=1;FillColor=RGB(0,255,0);FillOn=1;BorderOn=1;Align=1")

        Dim y2, H2 As Double

        s = "Qualified Paid|Qualified Non-Paid|Total Qualified"
        dY += obj.H
        ' Three columns of 166.666 starting at x 200 end near x 700, matching the header's right
        ' edge.
        obj = Document1.DrawTable(200, dY, s, "TableFormat=166.666|166.666|166.666", _
                        "FontSize=10;FillColor=RGB(255,255,0);FillOn=1;BorderOn=1;Align=1")

        ' The top and combined height of the two sub-header rows are recorded, so the left label
        ' cell can span both of them.
        y2 = dY
        H2 = obj.H

        s = "Copies|Percent|Copies|Percent|Copies|Percent"
        dY += obj.H
        ' Each of the six 83.333 columns is half of a 166.666 column above it.
        obj = Document1.DrawTable(200, dY, s, "TableFormat=83.333|83.333|83.333|83.333|83.333|83.333", _
                        "FontSize=10;FillColor=RGB(255,255,0);FillOn=1;BorderOn=1;Align=1")
        H2 += obj.H

        s = "QUALIFIED CIRCULATION"
        Dim size As SizeF = Document1.CalcString(s, "FontSize=10")
        Dim offset As Double
        ' Equal top and bottom margins centre the label vertically. For example, with H2 = 40 and
        ' a text height of 14, the offset is 13.
        offset = (H2 - size.Height) / 2

        obj = Document1.DrawText(dX, y2, 200, s, _
            "FontSize=10;FillColor=RGB(255,255,0);FillOn=1;BorderOn=1;Align=1" _
            & ";ObjectMarginTop=" & CStr(offset) _
            & ";ObjectMarginBottom=" & CStr(offset))

        s = "Individual|67,947|70.5|7,970|8.3|75,917|78.8;"
        s += "Group|0|0.0|0|0.0|0|0.0;"
        s += "Association|0|0.0|0|0.0|0|0.0;"
        s += "Gift|0|0.0|0|0.0|0|0.0;"
        s += "Delivered Unlabeled Copies|0|0.0|0|0.0|0|0.0;"
        s += "*Bulk|4,263|4.4|0|0.0|4,263|4.4;"
        s += "Single Copy Sales|16,186|16.8|0|0.0|16,186|16.8"

        ' The data rows start at the bottom of the label cell, which spans both header rows.
        dY = obj.Y2
        ' The string has seven semicolon-separated rows, each with seven "|" cells that line up
        ' with the seven TableFormat widths (200 plus six of 83.333, making 700).
        obj = Document1.DrawTable(dX, dY, s, "TableFormat=200|83.333|83.333|83.333|83.333|83.333|83.333", _
                        "FontSize=10;BorderOn=1;Align=1")

        s = "TOTAL|88,396|91.7|7,970|8.3|96,366|100.0"
        dY += obj.H
        obj = Document1.DrawTable(dX, dY, s, "TableFormat=200|83.333|83.333|83.333|83.333|83.333|83.333", _
                        "FontSize=10;FontBold=1;BorderOn=1;Align=1;FillColor=RGB(255,255,0);FillOn=1")

        s = "Geographical Breakout"
        dY += obj.H + 20
        obj = Document1.DrawString(dX + 180 + 20, dY, s, _
                        "FontSize=18;FontBold=1")

        Dim cTickX, cTickY, cValue, cLabel As Collection

        cTickX = New Collection
        cTickY = New Collection
        cValue = New Collection
        cLabel = New Collection

        cTickX.Add("0")
        Dim i As Integer
        For i = 2 To 9
            ' With i from 2 to 9 this adds "3,000" through "24,000", giving nine ticks in all
            ' (eight intervals) after "0".
            cTickX.Add(CStr(3 * (i - 1)) & ",000")
        Next
        cTickY.Add("East")
        cTickY.Add("Central")
        cTickY.Add("Mountain")
        cTickY.Add("Pacific")
        cTickY.Add("U.S. Territories")
        cTickY.Add("International")
        ' The values are in thousands, so they match the tick labels. The printed labels are kept
        ' in cLabel.
        cValue.Add(13.381)
        cValue.Add(15.019)
        cValue.Add(5.093)
        cValue.Add(18.594)
        cValue.Add(1.114)
        cValue.Add(12.214)
        cLabel.Add("13,381")
        cLabel.Add("15,019")
        cLabel.Add("5,093")
        cLabel.Add("18,594")
        cLabel.Add("1,114")
        cLabel.Add("12,214")

        ' Only the height of the string is used, as the bar thickness and as part of the row
        ' pitch, which adds a 7.894 gap.
        size = Document1.CalcString("dummy", "FontSize=10")
        dY += obj.H + 10
        ' 62.5 units per 3,000 makes the axis 8 × 62.5 = 500 wide. It starts at x 200, under the
        ' column divider.
        DrawHorzBarGraph(Document1, 200.0, dY, 62.5, size.Height + 7.894, cTickX, cTickY, cValue, cLabel, size.Height)

        Document1.StorePage()

    End Sub

    Private Sub DrawHorzBarGraph(ByVal doc As Document, ByVal Left As Double, ByVal Top As Double, ByVal TickSpaceX As Double, _
            ByVal TickSpaceY As Double, ByVal cTickX As Collection, ByVal cTickY As Collection, ByVal cValue As Collection, _
            ByVal cLabel As Collection, ByVal textHeight As Double)

        Dim i As Integer
        Dim TickSpaceLY As Double = TickSpaceY * (cTickY.Count + 1)
        ' The frame width comes from the number of tick intervals, Count - 1, so the last tick
        ' falls on its right edge.
        doc.DrawRectangle(Left, Top, TickSpaceX * (cTickX.Count - 1), TickSpaceLY, "")

        Dim lineLength As Double = 3.947
        ' draws the bottom line and ticks
        Dim x, y As Double

        y = Top + TickSpaceLY
        For i = 1 To cTickX.Count
            ' Collections are 1-based, so tick 1 sits at Left and tick i sits (i - 1) spacings to
            ' the right.
            x = Left + (i - 1) * TickSpaceX
            doc.DrawLine(x, y, x, y + lineLength)

            doc.DrawString(x, y, CStr(cTickX.Item(i)), "Align=1")

        Next

        ' draws the left line and ticks
        Dim offsetY As Double = textHeight
        x = Left - lineLength
        For i = 1 To cTickY.Count
            ' Each category band, textHeight high, is centred on grid line i. The same y is used
            ' in the bar loop below, so labels and bars line up.
            y = Top + i * TickSpaceY - offsetY / 2
            doc.DrawString(x, y, CStr(cTickY.Item(i)), "Align=2")
        Next

        Dim len As Double
        For i = 1 To cTickY.Count
            y = Top + i * TickSpaceY - offsetY / 2
            ' 20.8333 is 62.5 / 3, the units per 1,000. For example, 18.594 gives about 387.4
            ' units, which is within the 500-wide frame. cValue needs at least cTickY.Count items.
            len = cValue.Item(i) * 20.8333
            doc.DrawRectangle(Left, y, len, offsetY, "FillColor=RGB(255, 0, 0);FillOn=1")
            ' The printed value is placed just past the end of its bar.
            doc.DrawString(Left + len + lineLength, y, CStr(cLabel.Item(i)))
        Next

    End Sub

End Class
