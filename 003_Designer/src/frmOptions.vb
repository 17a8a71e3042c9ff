' Options dialog that records whether the user confirmed it: Load clears the flag, OK sets it and
' Cancel clears it, each button closing the form, so the caller reads Dirty after the dialog
' closes.
Option Strict Off
Option Explicit On 
Public Class frmOptions
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        '此方法是 Windows Form 設計工具所需要的。
        '請不要使用程式碼編輯器來修改它。
        InitializeComponent()

    End Sub

    Private m_bDirty As Boolean

    '產生此物件的唯讀參照.
    Public ReadOnly Property Dirty() As Boolean
        Get
            Return m_bDirty
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Set before closing so Dirty is already true when the caller checks it.
        m_bDirty = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_bDirty = False
        Me.Close()
    End Sub

    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reset on each load, so a reused form does not carry over an earlier OK; closing by other
        ' means also leaves it false.
        m_bDirty = False
    End Sub
End Class
