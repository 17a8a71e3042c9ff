' Draws page decorations onto an AceView Document: a border around the effective page area, and
' header or footer lines split into left, center and right parts. DrawHeader and DrawFooter only
' choose a vertical position and pass it to DoDrawHeader, which places each part.
' DrawTopCenterPageNumbering goes through every page in turn, selecting it, drawing its number as
' a centered header and then storing it.
Imports SelvaNex.AceView
Imports System.Drawing.Printing
Imports System.Drawing

Public Class AceViewLib
    'SolidLine
    'DashLine
    'DotLine
    'DashDotLine
    'DashDotDotLine
    'ThinColor=255,255,0;ThickColor=0,255,0;ThinPenStyle=DashLine;ThickPenStyle=DotLine
    Public Shared Sub DrawPageBorder(ByVal doc As Document, ByVal attrib As String)
        doc.DrawRectangle(0, 0, doc.EffectivePageWidth, doc.EffectivePageHeight, attrib)
    End Sub


    Public Shared Sub DrawHeader(ByVal doc As Document, ByVal strHeader As String, ByVal attrib As String, Optional ByVal offsetY As Double = 0)
        Dim size As SizeF = doc.CalcString(strHeader, attrib)
        ' Moving up by the text height puts the header's bottom edge on the top edge of the
        ' effective area, and a positive offsetY lowers it.
        Dim y As Double = -size.Height + offsetY
        DoDrawHeader(doc, y, strHeader, attrib)
    End Sub

    Public Shared Sub DrawFooter(ByVal doc As Document, ByVal strFooter As String, ByVal attrib As String, Optional ByVal offsetY As Double = 0)
        Dim y As Double = doc.EffectivePageHeight + offsetY
        DoDrawHeader(doc, y, strFooter, attrib)
    End Sub

    ''' <summary>
    ''' The text must contain at least two "|" separators, giving the left, center and right parts;
    ''' for example "|Page 2 of 5|" leaves left and right empty, so only the middle part is drawn,
    ''' at half width with Align=1.
    ''' </summary>
    Private Shared Sub DoDrawHeader(ByVal doc As Document, ByVal y As Double, ByVal strHeader As String, ByVal attrib As String)
        Dim arr() As String = strHeader.Split("|"c)

        Dim partAttrib, part As String
        Dim x As Double

        x = 0
        partAttrib = attrib & ";Align=0"
        part = arr(0)
        If part <> "" Then doc.DrawString(x, y, part, partAttrib)

        x = doc.EffectivePageWidth / 2
        partAttrib = attrib & ";Align=1"
        part = arr(1)
        If part <> "" Then doc.DrawString(x, y, part, partAttrib)

        x = doc.EffectivePageWidth
        partAttrib = attrib & ";Align=2"
        part = arr(2)
        If part <> "" Then doc.DrawString(x, y, part, partAttrib)
    End Sub


    Public Shared Sub DrawTopCenterPageNumbering(ByVal doc As Document, Optional ByVal offsetY As Double = 0)
        Dim attrib As String = "FontSize=12"
        Dim pageCount As Integer = doc.PageCount
        Dim i As Integer
        For i = 0 To pageCount - 1
            ' The page is selected before drawing and stored afterwards, once for each page.
            doc.PageIndex = i
            Dim s As String = "|Page " & i + 1 & " of " & pageCount & "|"
            DrawHeader(doc, s, attrib, offsetY)
            doc.StorePage()
        Next i
    End Sub

End Class
