' Builds and shows a one-page audio/video hookup diagram in a preview form. On load it creates a
' document and sets its pen, margins and font. It then binds the document to the viewer, draws
' every shape onto page 0, stores the page and applies the zoom picked in the combo box. Drawing
' flows from Draw_Hkup_AVPage through small helpers that turn coordinates and flags into property
' strings for the document's DrawString, DrawText, DrawLine, DrawRectangle and DrawArrow calls.
' Positions are in hundredths of an inch, and TP converts twips into those units. The measured
' text height is cached in fields by Draw_Hkup_AVPage and read by the label and box helpers, so it
' has to run before them.
Imports SelvaNex.AceView

Public Class frmTechDraw

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Document units per inch; TP divides twips by 1440 and multiplies by this, so TP(720) gives
    ''' 50, half an inch.
    ''' </summary>
    Private Const INCH As Double = 100
    ''' <summary>
    ''' One sixteenth of an inch, 6.25 units, used by DrawLegend as the gap from the left and bottom
    ''' of the usable page.
    ''' </summary>
    Private Const conObjectMarginVert As Double = 0.0625 * INCH
    ''' <summary>
    ''' Width of the device, amplifier, cable box and wireless boxes, 1.75 inches.
    ''' </summary>
    Private Const conDeviceWidth As Double = 175
    ''' <summary>
    ''' Left edge of the receiver block; its labels use AVY1 (150) as their width, so a
    ''' right-aligned label ends at 250 + 150 = 400, which is AVX2, where the connection lines
    ''' start.
    ''' </summary>
    Private Const AVX1 As Double = 250
    ''' <summary>
    ''' Top of the receiver block; video input rows are based at AVY1 + TP(2160) = 300 and audio
    ''' input rows at AVY1 + TP(6480) = 600.
    ''' </summary>
    Private Const AVY1 As Double = 150
    Private Const AVX2 As Double = 400
    Private Const AVY2 As Double = 950
    Private Const conSpcW As Double = 6.944444444444445
    Private Const conW As Double = 3.125
    Private Const conH As Double = 6.25
    ''' <summary>
    ''' Passed through TP by DrawArrow type 5, so each arm of its slash reaches TP(50) ≈ 3.47 units
    ''' from the point.
    ''' </summary>
    Private Const conMatch As Double = 50

    ''' <summary>
    ''' Created in the load handler; every drawing helper writes to this field rather than to a
    ''' passed document.
    ''' </summary>
    Private WithEvents Document1 As SelvaNex.AceView.Document
    ''' <summary>
    ''' Row pitch for the whole diagram: measured text height plus TP(60) padding above and below.
    ''' </summary>
    Private fHkupElementHeight As Double
    ''' <summary>
    ''' Height of one 10-point text line, cached by Draw_Hkup_AVPage; before that it is 0, which
    ''' changes the margins DrawLabel and DrawBoxText compute.
    ''' </summary>
    Private fTextHeight As Double

    ''' <summary>
    ''' Pen width TP(10) is about 0.69 units and each margin TP(720) is 50 units.
    ''' </summary>
    Private Sub InitializeDocument(ByVal doc As SelvaNex.AceView.Document)
        doc.PenWidth = TP(10)
        doc.MarginLeft = TP(720)
        doc.MarginTop = TP(720)
        doc.MarginRight = TP(720)
        doc.MarginBottom = TP(720)
        doc.LineSpace = 1
        doc.FontName = "Arial"
        doc.FontSize = 10
    End Sub
    Private Sub InitializeUI()
        cboZoom.DropDownStyle = ComboBoxStyle.DropDownList
        cboZoom.Items.Clear()
        cboZoom.Items.Add("60")
        cboZoom.Items.Add("80")
        cboZoom.Items.Add("100")
        cboZoom.Items.Add("150")
        cboZoom.Items.Add("200")
        cboZoom.Items.Add("250")

        ' Setting SelectedIndex raises SelectedIndexChanged, so this already runs Zoom once,
        ' before the load handler binds the document to the viewer.
        cboZoom.SelectedIndex = 2 'Default is 100%
    End Sub
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Prints from page index 0 through the last index, PageCount - 1.
        CPrint.PrintPages(Document1, 0, Document1.PageCount - 1, True)
    End Sub
    Private Sub cboZoom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboZoom.SelectedIndexChanged
        Call Zoom()
    End Sub
    ''' <summary>
    ''' Passes the selected percentage text from the combo box to the viewer's Zoom property and
    ''' then refreshes the preview.
    ''' </summary>
    Private Sub Zoom()
        Dim str As String
        str = cboZoom.SelectedItem
        Viewer1.Zoom = str
        Viewer1.Preview()
    End Sub
    ''' <summary>
    ''' Page 0 is selected before drawing and saved with StorePage once all shapes are on it; the
    ''' zoom is applied last so the preview shows the finished page.
    ''' </summary>
    Private Sub frmTechDraw_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cursor = Cursors.WaitCursor

        Document1 = New SelvaNex.AceView.Document
        InitializeDocument(Document1)
        InitializeUI()

        'Initialize viewer and display viewer's content first
        Viewer1.SetDocument(Document1)
        Document1.PageIndex = 0
        Draw_Hkup_AVPage(Document1)
        Document1.StorePage()
        ' This index change fires SelectedIndexChanged, which runs Zoom; the explicit call below
        ' runs it once more at 60%.
        cboZoom.SelectedIndex = 0 '60% Zoom

        Call Zoom()
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Example: TP(2160) = 2160 / 1440 * 100 = 150 units.
    ''' </summary>
    Private Function TP(ByVal twips As Double) As Double
        TP = twips / 1440 * INCH
    End Function
    ''' <summary>
    ''' Lays out the page in rows of height connH: receiver labels on the left, audio lines running
    ''' right from AVX2, the video block, speakers and the wireless pair. Video and audio rows share
    ''' base Y values with their labels, so each connector lines up with its label.
    ''' </summary>
    Private Sub Draw_Hkup_AVPage(ByVal doc As SelvaNex.AceView.Document)
        Dim i As Integer
        Dim j As Integer
        Dim y As Double
        Dim connH As Double
        Dim size As SizeF
        'To calculate text height, this dummy text string is used.
        size = doc.CalcString("dummy", "FontSize=10")
        fTextHeight = size.Height 'text height
        ' Example: with a text height h, each row is h + 2 * TP(60) = h + 8.33 units.
        fHkupElementHeight = fTextHeight + 2 * TP(60)

        ' The receiver outline drawn next is AVY1 = 150 wide and 800 tall at (250, 150).
        connH = fHkupElementHeight
        'Create the page border
        AceViewLib.DrawPageBorder(doc, "")
        AceViewLib.DrawHeader(doc, "Northwind Audio Inc|Video/Audio Hookup Diagram|Jane Doe", "FontSize=16", 0)
        AceViewLib.DrawFooter(doc, "|Page 1|", "FontSize=16", 0)

        'Draw legend
        Call DrawLegend(doc, 1, 1)

        ''---------------------------------------------
        ' Draw Video/Audio connections 
        '----------------------------------------------
        Call DrawBox(TP(20), AVX1, AVY1, AVY1, 800)
        ' Center alignment shifts the anchor to 250 + 150 / 2 = 325.
        Call DrawLabel("Receiver G103", AVX1, AVY1, AVY1, 1, 1, 0, 0)

        'Draw "Video Inputs" label
        Call DrawLabel("Video Inputs", AVX1, AVY1 + TP(2160), AVY1, 2, 1, 0, 1)

        'Draw "Audio Inputs" label
        Call DrawLabel("Audio Inputs", AVX1, AVY1 + TP(6480), AVY1, 2, 1, 0, 1)

        ' VCR1 sits one row below the Video Inputs heading at 300 + connH, through AUX3 at 300 + 6
        ' * connH, matching numbered rows 1 to 6 of the video block.
        Call DrawLabel("VCR1", AVX1, AVY1 + TP(2160) + 1 * connH, AVY1, 2, 0, 0, 0)
        Call DrawLabel("VCR2", AVX1, AVY1 + TP(2160) + 2 * connH, AVY1, 2, 0, 0, 0)
        Call DrawLabel("LASER", AVX1, AVY1 + TP(2160) + 3 * connH, AVY1, 2, 0, 0, 0)
        Call DrawLabel("AUX1", AVX1, AVY1 + TP(2160) + 4 * connH, AVY1, 2, 0, 0, 0)
        Call DrawLabel("AUX2", AVX1, AVY1 + TP(2160) + 5 * connH, AVY1, 2, 0, 0, 0)
        Call DrawLabel("AUX3", AVX1, AVY1 + TP(2160) + 6 * connH, AVY1, 2, 0, 0, 0)

        ' Index 0 stays unused so the loop counter doubles as the row number; entries 5 to 12
        ' become AUX5 to AUX12.
        Dim strAudioDevices(12) As String
        strAudioDevices(1) = "CD"
        strAudioDevices(2) = "CASSETTE"
        strAudioDevices(3) = "RECORDER"
        strAudioDevices(4) = "TUNER"
        For i = 5 To 12
            strAudioDevices(i) = "AUX" & i
        Next

        For i = 1 To 12
            ' Row i of the audio inputs; e.g. i = 1 sits at 600 + connH, and its line runs at the
            ' row middle from x = 400 to 700.
            y = AVY1 + TP(6480) + i * connH
            Call DrawLabel(strAudioDevices(i), AVX1, y, AVY1, 2, 0, 0, 0)
            Call DrawConnection(0, AVX2, y + 0.5 * connH, 700, y + 0.5 * connH)
            Call DrawArrow(AVX2, y + 0.5 * connH, 1)
            ' Type 1 puts an arrowhead at the receiver end and type 5 a short diagonal slash at
            ' the far end.
            Call DrawArrow(700, y + 0.5 * connH, 5)
            'Draw match line
            Call DrawText("match line " & i, AVX2, y + 0.5 * connH - connH, 300, connH, 2)
        Next

        '--------------------------------------------
        ' Draw Video Devices with connections 
        '---------------------------------------------
        Dim X As Double
        Dim Y1 As Double
        Dim H As Double
        Dim W As Double
        ' W = 37.5 units; the block starts one width right of AVX2 at x = 437.5, two rows above
        ' the video base of 300, so its numbered rows 3 to 8 line up with VCR1 to AUX3.
        W = TP(540)
        ' Nine rows: T1, T2, one spare row and six numbered connectors.
        H = 9 * connH
        X = AVX2 + W
        Y1 = AVY1 + TP(2160) - 2 * connH

        Call Draw_Hkup_AVPage_VideoDevices(X, Y1, H, W, connH)

        'The rest are audio speakers in fixed position
        X = AVX1
        ' The speaker heading sits 1.5 rows below the audio base of 600, and its rows follow one
        ' connH apart.
        Y1 = AVY1 + TP(6480) + 3 / 2 * connH
        W = AVY1

        'Speakers
        Call DrawLabel("Speakers", X, Y1, W, 0, 1, 0, 1)
        Call DrawLabel("Main", X, Y1 + 1 * connH, W, 0, 0, 0, 0)
        Call DrawLabel("Center", X, Y1 + 2 * connH, W, 0, 0, 0, 0)
        Call DrawLabel("Side", X, Y1 + 3 * connH, W, 0, 0, 0, 0)
        Call DrawLabel("Rear", X, Y1 + 4 * connH, W, 0, 0, 0, 0)
        Call DrawLabel("Sub", X, Y1 + 5 * connH, W, 0, 0, 0, 0)
        ' Reuses the array for amplifier names; entries 3 and 5 are empty, so the Side and Sub
        ' speakers get a direct line with no amplifier box.
        strAudioDevices(1) = "Main Amplifer"
        strAudioDevices(2) = "Center Amplifer"
        strAudioDevices(3) = ""
        strAudioDevices(4) = "Rear Amplifer"
        strAudioDevices(5) = ""
        For j = 1 To 5
            Call DrawSpeaker(strAudioDevices(j), AVX1, Y1 + j * connH, conDeviceWidth, connH)
        Next
        'Draw wireless workstation
        X = TP(720)
        ' The wireless screen's top is at 150 + 300 = 450; the transmitter sits 2 * H higher,
        ' leaving a gap of H.
        Y1 = AVY1 + 3 * TP(1440)
        W = conDeviceWidth
        H = 3 / 2 * connH
        Call DrawBoxText("Wireless Screen - T120", TP(20), X, Y1, W, H)
        ' The transmitter's bottom edge is at Y1 - H, so the line from Y1 up to Y1 - H joins the
        ' two boxes at their horizontal centers.
        Call DrawBoxText("900 MHz Transmitter", TP(20), X, Y1 - 2 * H, W, H)
        'Draw Connection
        Call DrawConnection(0, X + W / 2, Y1, X + W / 2, Y1 - H)
    End Sub
    ''' <summary>
    ''' Draws a bordered information table at the bottom-left of the usable page. The cell text is
    ''' semicolon-separated, and CalcObject measures it with the same table properties first so its
    ''' height is known before placing it.
    ''' </summary>
    Private Sub DrawLegend(ByVal doc As SelvaNex.AceView.Document, ByVal nPage As Integer, ByVal nTotalPage As Integer)
        Dim x As Double
        Dim sProperty As String
        Dim sText As String
        Dim obj As CObject
        Dim H As Double
        Dim V As Double
        Dim Y1 As Double

        sText = "Project:  Doe Residence;"
        sText = sText & "Client:  Jane Doe;"
        sText = sText & "Date:  " & Date.Today & ";"
        sText = sText & "Page:  " & nPage & " of " & nTotalPage & ""

        'Set Table properties
        sProperty = "TableFormat=" & 200

        'Set object size to store header's height
        obj = doc.CalcObject(CObject.Types.Table, 200, sText, sProperty, "")
        H = obj.H

        'Header position from the left of the paper
        V = conObjectMarginVert
        ' The table's top goes at EffectivePageHeight - H - 6.25, so its bottom sits 6.25 units
        ' above the usable page bottom.
        x = V
        'Y position of the header
        Y1 = doc.EffectivePageHeight - H - V

        'Draw header
        doc.DrawTable(x, Y1, sText, sProperty, "BorderOn=1")
    End Sub
    Private Sub DrawBox(ByVal fPenWidth As Double, ByVal fX1 As Double, ByVal fY1 As Double, ByVal fWidth As Double, ByVal fHeight As Double)
        Document1.DrawRectangle(fX1, fY1, fWidth, fHeight, "PenWidth=" & fPenWidth)
    End Sub
    ''' <summary>
    ''' nAlign 0, 1 and 2 move the anchor to the left edge, middle or right edge of the nWidth span,
    ''' with the Align property telling the library how text sits on it. The top margin is a quarter
    ''' of the cached text height.
    ''' </summary>
    Private Sub DrawLabel(ByVal sText As String, ByVal nX As Double, ByVal nY As Double, ByVal nWidth As Double, ByVal nAlign As Integer, ByVal nBold As Integer, ByVal nItalic As Integer, ByVal nUnderline As Integer)
        Select Case nAlign
            Case 0 'Left
                nX = nX
            Case 1 'Center
                nX = nX + nWidth / 2
            Case 2 'Right
                nX = nX + nWidth
        End Select
        Dim sFont As String
        sFont = "ObjectMarginTop=" & fTextHeight / 4 & ";Align=" & nAlign & ";" & GetFont(nBold, nItalic, nUnderline)
        Document1.DrawString(nX, nY, sText, sFont)
    End Sub
    ''' <summary>
    ''' A flag of -1 leaves that property out and any other value is written as given, e.g. (1, 0,
    ''' -1) gives ";FontBold=1;FontItalic=0".
    ''' </summary>
    Private Function GetFont(ByVal nBold As Integer, ByVal nItalic As Integer, ByVal nUnderline As Integer) As String
        Dim sTmp As String
        sTmp = ""
        If nBold <> -1 Then sTmp = sTmp & ";FontBold=" & nBold
        If nItalic <> -1 Then sTmp = sTmp & ";FontItalic=" & nItalic
        If nUnderline <> -1 Then sTmp = sTmp & ";FontUnderline=" & nUnderline
        GetFont = sTmp
    End Function
    ''' <summary>
    ''' Centers one line vertically in a box of nHeight by splitting the spare height equally into
    ''' top and bottom margins; the line height comes from measuring a sample string with no extra
    ''' properties.
    ''' </summary>
    Private Sub DrawText(ByVal sText As String, ByVal nX1 As Double, ByVal nY1 As Double, ByVal nWidth As Double, ByVal nHeight As Double, ByVal nAlign As Integer)
        Dim sProp As String
        'Center object
        Dim fMargin As Double
        Dim size As SizeF
        size = Document1.CalcString("dummy", "")
        ' Example: nHeight 20 and a line height of 12 give margins of 4 above and below.
        fMargin = (nHeight - size.Height) / 2
        sProp = "Align=" & nAlign & ";ObjectMarginTop=" & fMargin & ";ObjectMarginBottom=" & fMargin
        Document1.DrawText(nX1, nY1, nWidth, sText, sProp)
    End Sub
    ''' <summary>
    ''' The pen width is an Integer, so a Double such as TP(20) ≈ 1.39 is rounded to 1 on the way
    ''' in.
    ''' </summary>
    Private Sub DrawConnection(ByVal nPenWidth As Integer, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        Dim sTmp As String = "PenWidth=" & nPenWidth
        Document1.DrawLine(x1, y1, x2, y2, sTmp)
    End Sub
    ''' <summary>
    ''' Type 1 draws an arrow from TP(90) = 6.25 units right of the point back to the point. Type 5
    ''' draws a slash through the point, upper left to lower right. Any other type draws nothing.
    ''' </summary>
    Private Sub DrawArrow(ByVal startX1 As Double, ByVal startY1 As Double, ByVal nType As Integer)
        Dim fMargin As Double
        Dim fLen As Double
        fMargin = TP(conMatch)
        fLen = TP(100)
        Select Case nType
            Case 1
                Document1.DrawArrow(startX1 + TP(90), startY1, startX1, startY1, "FillOn=1")
            Case 5
                Document1.DrawLine(startX1 - fMargin, startY1 - fMargin, startX1 + fMargin, startY1 + fMargin, "")
        End Select
    End Sub
    ''' <summary>
    ''' Rows are nHeight apart: T1 and T2 on rows 0 and 1, connectors 1 to 6 on rows 3 to 8. Each
    ''' device box sits one width w right of the block. From its right edge a stub leads to a
    ''' vertical bus at x1 + 2 * w + conDeviceWidth + w / 2, which runs to the cable box's middle
    ''' height.
    ''' </summary>
    Private Sub Draw_Hkup_AVPage_VideoDevices(ByVal x1 As Double, ByVal y1 As Double, ByVal h As Double, ByVal w As Double, ByVal nHeight As Double)
        Dim nConnectors As Integer
        Dim i As Integer
        Dim y As Double
        Dim j As Integer
        'Draw body
        Call DrawBox(TP(20), x1, y1, w, h)
        Call DrawLabel("T1", x1, y1, w, 1, 0, 0, 0)
        Call DrawLabel("T2", x1, y1 + nHeight, w, 1, 0, 0, 0)
        For j = 1 To 6
            y = y1 + 3 * nHeight + (j - 1) * nHeight
            Call DrawLabel("" & j, x1, y, w, 1, 0, 0, 0)
        Next
        Call DrawLabel("Power Control", x1, y1 + h, w, 1, 1, 0, 0)
        Call DrawLabel("Sense I/O", x1, y1 + h + 0.8 * nHeight, w, 1, 1, 0, 0)
        'Draw the rest of devices in fixed position

        Dim TVBox_X1 As Integer
        Dim TVBOX_Y1 As Integer
        Dim TVBOX_W As Integer
        Dim TVBOX_H As Integer
        TVBox_X1 = TP(720)
        TVBOX_Y1 = TP(720)
        TVBOX_W = 175
        ' These are Integers, so TP(720) = 50 fits exactly but 1.5 * nHeight is rounded to a whole
        ' unit.
        TVBOX_H = 1.5 * nHeight
        ' The cable box sits at the top-left margin corner (50, 50) and is where every device's
        ' bus line ends.
        Call DrawBoxText("CableBox M201", TP(20), TVBox_X1, TVBOX_Y1, TVBOX_W, TVBOX_H)

        Dim strOtherDevices(6) As String
        strOtherDevices(1) = "Projector"
        strOtherDevices(2) = "Control TV"
        For i = 1 To 2
            ' In the TV label below, & binds after subtraction, so i = 1 writes TV2 at 300 -
            ' nHeight, the T2 row, and i = 2 writes TV1 on the T1 row.
            y = y1 + (i - 1) * nHeight
            ' The box is 0.8 row tall and inset 0.1 row from the row top, so its middle is the row
            ' middle y + 0.5 * nHeight.
            Call DrawBoxText(strOtherDevices(i), TP(20), x1 + 2 * w, y + 0.1 * nHeight, conDeviceWidth, 0.8 * nHeight)
            Call DrawConnection(0, x1 + w, y + 0.5 * nHeight, x1 + 2 * w, y + 0.5 * nHeight)
            Call DrawArrow(x1 + w, y + 0.5 * nHeight, 1)
            'Draw TV1
            Call DrawLabel("TV" & 3 - i, AVX1, AVY1 + TP(2160) - i * nHeight, AVY1, 2, 0, 0, 0)
            'Draw Right arrow
            Call DrawConnection(0, x1 - w, y + 0.5 * nHeight, x1, y + 0.5 * nHeight)
            ' The left feed starts at x1 - w, which is AVX2 = 400 when called from
            ' Draw_Hkup_AVPage, and ends at the block's left edge.
            Call DrawArrow(x1 - w, y + 0.5 * nHeight, 1)
            Call DrawConnection(TP(20), x1 + 2 * w + conDeviceWidth, y + 0.5 * nHeight, x1 + 2 * w + conDeviceWidth + w / 2, y + 0.5 * nHeight)
            Call DrawArrow(x1 + 2 * w + conDeviceWidth, y + 0.5 * nHeight, 1)

            Call DrawConnection(TP(20), x1 + 2 * w + conDeviceWidth + w / 2, y + 0.5 * nHeight, x1 + 2 * w + conDeviceWidth + w / 2, TVBOX_Y1 + TVBOX_H / 2)

            ' Horizontal leg from the cable box's right edge to the bus; every iteration draws
            ' this same segment.
            Call DrawConnection(TP(20), TVBox_X1 + TVBOX_W, TVBOX_Y1 + TVBOX_H / 2, x1 + 2 * w + conDeviceWidth + w / 2, TVBOX_Y1 + TVBOX_H / 2)

        Next
        'Draw VCR connections
        nConnectors = 6
        strOtherDevices(1) = "VCR 1"
        strOtherDevices(2) = "VCR 2"
        strOtherDevices(3) = "LASER 1"
        strOtherDevices(4) = "AUX 1"
        strOtherDevices(5) = "AUX 2"
        strOtherDevices(6) = "AUX 3"
        ' Same wiring as the loop above for connector rows 3 to 8, each level with a receiver
        ' video input label.
        For i = 1 To nConnectors
            j = i
            y = y1 + 3 * nHeight + (j - 1) * nHeight

            Call DrawBoxText(strOtherDevices(i), TP(20), x1 + 2 * w, y + 0.1 * nHeight, conDeviceWidth, 0.8 * nHeight)
            Call DrawConnection(0, x1 + w, y + 0.5 * nHeight, x1 + 2 * w, y + 0.5 * nHeight)
            Call DrawArrow(x1 + w, y + 0.5 * nHeight, 1)
            'Draw Right arrow
            Call DrawConnection(0, x1 - w, y + 0.5 * nHeight, x1, y + 0.5 * nHeight)
            Call DrawArrow(x1 - w, y + 0.5 * nHeight, 1)
            Call DrawConnection(TP(20), x1 + 2 * w + conDeviceWidth, y + 0.5 * nHeight, x1 + 2 * w + conDeviceWidth + w / 2, y + 0.5 * nHeight)
            Call DrawArrow(x1 + 2 * w + conDeviceWidth, y + 0.5 * nHeight, 1)
            Call DrawConnection(TP(20), x1 + 2 * w + conDeviceWidth + w / 2, y + 0.5 * nHeight, x1 + 2 * w + conDeviceWidth + w / 2, TVBOX_Y1 + TVBOX_H / 2)
            Call DrawConnection(TP(20), TVBox_X1 + TVBOX_W, TVBOX_Y1 + TVBOX_H / 2, x1 + 2 * w + conDeviceWidth + w / 2, TVBOX_Y1 + TVBOX_H / 2)
        Next
    End Sub
    ''' <summary>
    ''' Bordered, centered text box whose margins split nHeight minus the cached line height, e.g. a
    ''' box 1.5 rows tall leaves (1.5 * connH - fTextHeight) / 2 above and below.
    ''' </summary>
    Private Sub DrawBoxText(ByVal sText As String, ByVal nPenWidth As Double, ByVal nX1 As Double, ByVal nY1 As Double, ByVal nWidth As Double, ByVal nHeight As Double)
        Dim sProp As String
        'Center object
        Dim fMargin As Double
        fMargin = (nHeight - fTextHeight) / 2
        sProp = "BorderOn=1;Align=1;PenWidth=" & nPenWidth & ";ObjectMarginTop=" & fMargin & ";ObjectMarginBottom=" & fMargin
        Document1.DrawText(nX1, nY1, nWidth, sText, sProp)
    End Sub
    ''' <summary>
    ''' Draws a speaker icon left of nX1 and its amplifier wiring. Sizes scale with the row: a = 0.2
    ''' * nHeight, s = 0.8 * nHeight / 3, and the total width is nAmpWidth + 4 * (a + s).
    ''' </summary>
    Private Sub DrawSpeaker(ByVal sText As String, ByVal nX1 As Double, ByVal nY1 As Double, ByVal nAmpWidth As Double, ByVal nHeight As Double)
        'Draw Ampilfer
        'parameters: nX1         " Speaker position on the form X1
        '            nY1         " Speaker position on the form Y1
        '            nAmpWidth       " Amplifer Width
        '            sText           " Amplifer name
        Dim nSpkWidth As Double
        Dim nAmpBoxWidth As Double
        Dim fDefaultSize As Double
        'Calculate
        fDefaultSize = 0.8 * nHeight
        nAmpBoxWidth = fDefaultSize / 4
        nSpkWidth = fDefaultSize / 3
        'Draw speaker
        Dim nWidth As Double
        Dim nTextWidth As Double
        Dim nX2 As Double
        Dim y2 As Double
        nWidth = nAmpWidth + 4 * (nAmpBoxWidth + nSpkWidth)
        nX2 = nX1 - nWidth
        y2 = nY1 + 0.5 * nHeight
        Document1.DrawRectangle(nX2 + nAmpBoxWidth, y2 - nAmpBoxWidth / 2, nAmpBoxWidth, nAmpBoxWidth, "")
        Document1.DrawLine(nX2, y2 - 1.5 * nAmpBoxWidth, nX2, y2 + 1.5 * nAmpBoxWidth)
        Document1.DrawLine(nX2, y2 - 1.5 * nAmpBoxWidth, nX2 + nAmpBoxWidth, y2 - nAmpBoxWidth / 2)
        Document1.DrawLine(nX2, y2 + 1.5 * nAmpBoxWidth, nX2 + nAmpBoxWidth, y2 + nAmpBoxWidth / 2)

        'Draw Ampifler
        If Len(sText) > 0 Then
            nTextWidth = nAmpWidth
            Call DrawBoxText(sText, TP(20), nX1 - nTextWidth - 2 * (nAmpBoxWidth + nSpkWidth), nY1 + 0.1 * nHeight, nTextWidth, 0.8 * nHeight)
            ' Example: nAmpWidth 175 and nHeight 20 give a = 4, s ≈ 5.33 and a total width ≈
            ' 212.3. At nX1 = 250 the speaker starts near x = 37.7 and the box spans about 56.3 to
            ' 231.3.
            Call DrawConnection(0, nX1 - nWidth + nAmpBoxWidth + nSpkWidth, nY1 + 0.5 * nHeight, nX1 - nTextWidth - 2 * (nAmpBoxWidth + nSpkWidth), nY1 + 0.5 * nHeight)
            Call DrawConnection(0, nX1 - 2 * (nAmpBoxWidth + nSpkWidth), nY1 + 0.5 * nHeight, nX1, nY1 + 0.5 * nHeight)
        Else
            Call DrawConnection(0, nX1 - nWidth + nAmpBoxWidth + nSpkWidth, nY1 + 0.5 * nHeight, nX1, nY1 + 0.5 * nHeight)
        End If
    End Sub

    Private Sub label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles label2.Click

    End Sub
End Class
