' A ListBox that always draws its items owner-drawn at fixed height and, on each selection change,
' repaints the previously selected item so its old highlight is cleared.
Imports System

Public Class clsListBox
    Inherits ListBox

    ' on property DrawMode
    Public Overrides Property DrawMode() As DrawMode
        Get
            Return MyBase.DrawMode
        End Get
        Set(value As DrawMode)
            MyBase.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
        End Set
    End Property

    Private mv_intLastSelected As Integer = -1
    Sub New()
    End Sub
    Private Sub clsListBox_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles Me.SelectedIndexChanged
        ' The repaint is skipped when the index did not change, when nothing was selected before
        ' (-1), or when items were removed and the old index is now past the end.
        If (Me.SelectedIndex <> mv_intLastSelected) _
        AndAlso (mv_intLastSelected >= 0) _
        AndAlso (Me.Items.Count > mv_intLastSelected) Then
            Dim rect As Rectangle = Me.GetItemRectangle(mv_intLastSelected)
            Me.Invalidate(rect)
            Me.Update()
        End If

        mv_intLastSelected = Me.SelectedIndex
    End Sub

End Class
