''' <summary>
''' Shows one SelvaNex.AceView.CObject in a dialog and writes the edits back into that same object.
''' A caller passes the object to SetObject, shows the form, and reads Dirty after it closes to
''' learn whether OK stored new values. On load, lstFont is filled with the installed font names,
''' and SetObjectParams copies the object's fields into the text boxes. It enables only the fields
''' that apply to the object's Type. Choosing a font rewrites the FontName entry in the
''' semicolon-separated attribute text, and OK then stores that text in Attrib.
''' </summary>
Public Class frmEdit
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " VARIABLES "

    Private m_obj As SelvaNex.AceView.CObject = Nothing
    ''' <summary>
    ''' Becomes True only after OK passes the X/Y check and writes the values. SetObject and Cancel
    ''' reset it to False, so closing the window any other way leaves it False.
    ''' </summary>
    Private m_bDirty As Boolean = False


#End Region

#Region " PROPERTIES & METHODS "

    Public ReadOnly Property Dirty() As Boolean
        Get
            Return m_bDirty
        End Get
    End Property

    ''' <summary>
    ''' Call this before the form is shown: Load fills the fields only when m_obj is already set,
    ''' and OK writes into whatever m_obj holds.
    ''' </summary>
    Public Sub SetObject(ByVal obj As SelvaNex.AceView.CObject)
        m_obj = obj
        m_bDirty = False
    End Sub


#End Region

#Region " EVENTS HANDLERS "

    Private Sub frmEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Load a list of fonts and set the object params
        Dim fonts As New System.Drawing.Text.InstalledFontCollection
        Dim n As Integer = fonts.Families.Length
        For i As Integer = 0 To n - 1
            lstFont.Items.Add(fonts.Families(i).Name)
        Next
        fonts.Dispose()
        lstFont.SetSelected(0, False)
        If m_obj IsNot Nothing Then
            SetObjectParams(m_obj)
        End If
    End Sub

    Private Sub SetObjectParams(ByVal obj As SelvaNex.AceView.CObject)
        txtName.Text = m_obj.Name
        txtX.Text = m_obj.X.ToString
        txtY.Text = m_obj.Y.ToString
        txtW.Text = m_obj.W.ToString
        txtH.Text = m_obj.H.ToString
        txtData.Text = m_obj.Data
        txtAttributes.Text = m_obj.Attrib
        txtFormat.Text = m_obj.Format
        txtAttributes.Text = m_obj.Attrib
        ' Every type-specific control starts off, and the Select Case below turns back on only
        ' what each type uses. For example, Table gets Data, Format and the font list, while
        ' HorzLine, VertLine, Rectangle and Ellipse keep all of them off. W and H stay disabled
        ' for every type.
        txtData.Enabled = False
        txtFormat.Enabled = False
        lblData.Enabled = False
        lblFormat.Enabled = False
        lblFont.Visible = False
        lstFont.Visible = False
        lblW.Enabled = False
        txtW.Enabled = False
        lblH.Enabled = False
        txtH.Enabled = False

        Dim sType As String = Nothing
        Select Case obj.Type
            Case SelvaNex.AceView.CObject.Types.[String]
                sType = "String"
                txtData.Enabled = True
                lblData.Enabled = True
                lblFont.Visible = True
                lstFont.Visible = True
            Case SelvaNex.AceView.CObject.Types.Text
                sType = "Text"
                txtData.Enabled = True
                lblData.Enabled = True
                lblFont.Visible = True
                lstFont.Visible = True
            Case SelvaNex.AceView.CObject.Types.Table
                sType = "Table"
                txtData.Enabled = True
                txtFormat.Enabled = True
                lblData.Enabled = True
                lblFormat.Enabled = True
                lblFont.Visible = True
                lstFont.Visible = True
            Case SelvaNex.AceView.CObject.Types.Image
                sType = "Image"
                txtData.Enabled = True
                lblData.Enabled = True
            Case SelvaNex.AceView.CObject.Types.HorzLine
                sType = "HorzLine"
            Case SelvaNex.AceView.CObject.Types.VertLine
                sType = "VertLine"
            Case SelvaNex.AceView.CObject.Types.Rectangle
                sType = "Rectangle"
            Case SelvaNex.AceView.CObject.Types.Ellipse
                sType = "Ellipse"
            Case SelvaNex.AceView.CObject.Types.PolyObject
                sType = "PolyObject"
                txtData.Enabled = True
                txtFormat.Enabled = True
                lblData.Enabled = True
                lblFormat.Enabled = True
            Case SelvaNex.AceView.CObject.Types.Custom
                sType = "Custom"
                txtData.Enabled = True
                txtFormat.Enabled = True
                lblData.Enabled = True
                lblFormat.Enabled = True
        End Select
        ' If the Type matches no case, sType stays Nothing and the caption ends right after the
        ' dash.
        Me.Text = "Edit Object - " & sType

    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_bDirty = False
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' OK writes the edited values straight into the object passed to SetObject and marks it
        ' dirty. A position that is not a number is refused first: nothing is written and the
        ' dialog stays open. W and H cannot be edited.
        If Not (IsNumeric(txtX.Text) And IsNumeric(txtY.Text)) Then
            MsgBox("X and Y must be numbers.")
            Exit Sub
        End If
        m_bDirty = True
        ' CDbl parses using the current culture, the same rules IsNumeric checked above.
        m_obj.X = CDbl(txtX.Text)
        m_obj.Y = CDbl(txtY.Text)
        ' The W and H boxes are disabled, so these lines write back the values that
        ' SetObjectParams loaded.
        m_obj.W = CDbl(txtW.Text)
        m_obj.H = CDbl(txtH.Text)
        m_obj.Data = txtData.Text
        m_obj.Format = txtFormat.Text
        m_obj.Attrib = txtAttributes.Text
        Me.Close()
    End Sub

    Private Sub lstFont_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFont.SelectedIndexChanged
        Dim sFont As String = CStr(lstFont.SelectedItem)
        Dim sAttr As String = txtAttributes.Text
        ' Any old FontName entry is removed before the new one is appended. For example, "Bold=1;
        ' FontName=Arial" with Tahoma chosen becomes "Bold=1;FontName=Tahoma". Empty attribute
        ' text becomes ";FontName=Tahoma".
        Dim n As Integer = sAttr.IndexOf("FontName")
        If n >= 0 Then
            sAttr = RemoveAttribKey(sAttr, "FontName")
        End If
        sAttr = sAttr & ";FontName=" & sFont
        txtAttributes.Text = sAttr
    End Sub


    ''' <summary>
    ''' Splits the text on ";" and trims each token. It drops every token that begins with key,
    ''' case-sensitively, and joins the rest with ";". Spaces around the kept tokens are removed in
    ''' the result.
    ''' </summary>
    Private Function RemoveAttribKey(ByVal strAttrib As String, ByVal key As String) As String
        Dim i As Integer
        Dim sTok() As String = strAttrib.Split(";"c)
        Dim sToken As String
        Dim sNew As String = ""
        For i = 0 To sTok.Length - 1
            sToken = Trim(sTok(i))
            If sToken.StartsWith(key) = False Then
                If sNew <> "" Then
                    sNew = sNew & ";"
                End If
                sNew = sNew & sToken
            End If
        Next
        Return sNew
    End Function

#End Region


End Class
