' Provides a ListView column sorter and two TextBox subclasses that filter typed characters.
' ListViewItemComparer is built with a column index and a sort direction, and it compares items by
' the text of that column's subitem, using numeric, date or plain string ordering. NumericTextBox
' accepts only digits and control characters. DecimalTextBox also accepts one separator string
' taken from StringTable. Both boxes become read-only while the right mouse button is held and
' swallow the Insert key.
Imports Automation

Friend Class ListViewItemComparer
    Implements IComparer
    Private col As Integer
    Private [Order] As SortOrder
    Public Sub New(ByVal column As Integer, ByVal order1 As SortOrder)
        col = column
        [Order] = order1
    End Sub
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim lx, ly As ListViewItem
        lx = CType(x, ListViewItem)
        ly = CType(y, ListViewItem)
        Dim xx As String
        ' An item with fewer subitems than col uses the StringTable.GetString37 value instead, so
        ' short rows still compare rather than throwing.
        If lx.SubItems.Count > col Then
            xx = lx.SubItems(col).Text
        Else
            xx = StringTable.GetString37()
        End If

        Dim yy As String
        If ly.SubItems.Count > col Then
            yy = ly.SubItems(col).Text
        Else
            yy = StringTable.GetString37()
        End If
        ' Return the comparison.
        If [Order] = SortOrder.Ascending Then
            ' Numeric ordering applies only when both texts pass IsNumeric, so "10" sorts after
            ' "9" (10 > 9), where String.Compare would put it first. If only one side is numeric
            ' or a date, plain string comparison decides.
            If IsNumeric(xx) And IsNumeric(yy) Then
                Return Val(xx).CompareTo(Val(yy))
            ElseIf IsDate(xx) And IsDate(yy) Then
                Return DateTime.Parse(xx).CompareTo(DateTime.Parse(yy))
            Else
                Return String.Compare(xx, yy)
            End If


        Else
            ' Descending order runs the same three tests with the arguments swapped, which
            ' reverses each result.
            If IsNumeric(xx) And IsNumeric(yy) Then
                Return Val(yy).CompareTo(Val(xx))
            ElseIf IsDate(xx) And IsDate(yy) Then
                Return DateTime.Parse(yy).CompareTo(DateTime.Parse(xx))
            Else
                Return String.Compare(yy, xx)
            End If

        End If


    End Function
End Class
Public Class NumericTextBox
    Inherits System.Windows.Forms.TextBox
    Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The box stays read-only from a right-button press until any mouse button is released.
    ''' </summary>
    Private Sub NumericTextBox_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown, Me.MouseDown
        If e.Button = MouseButtons.Right Then Me.ReadOnly = True
    End Sub
    Private Sub NumericTextBox_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp, Me.MouseUp
        Me.ReadOnly = False
    End Sub
    Private Sub NumericTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown, Me.KeyDown
        If e.KeyValue = Keys.Insert Then e.Handled = True
    End Sub
    Private Sub NumericTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress, Me.KeyPress
        Dim chr As Integer = Convert.ToInt32(e.KeyChar)
        ' A character is rejected by setting Handled. Character code 22 is refused even though it
        ' counts as a control character.
        If (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) = False Or chr = 22 Then
            e.Handled = True
        End If
    End Sub
End Class
Friend Class DecimalTextBox
    Inherits System.Windows.Forms.TextBox
    Sub New()
        MyBase.New()
    End Sub
    Private Sub DecimalTextBox_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown, Me.MouseDown
        If e.Button = MouseButtons.Right Then Me.ReadOnly = True
    End Sub

    Private Sub DecimalTextBox_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp, Me.MouseUp
        Me.ReadOnly = False
    End Sub
    Private Sub DecimalTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown, Me.KeyDown
        If e.KeyValue = Keys.Insert Then e.Handled = True
    End Sub
    Private Sub DecimalTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress, Me.KeyPress
        Dim chr As Integer = Convert.ToInt32(e.KeyChar)
        ' And binds tighter than Or, so the separator is accepted only while Text does not already
        ' contain it. Digits and control characters pass as in NumericTextBox.
        If (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Or e.KeyChar = StringTable.GetString70() And Not Text.Contains(StringTable.GetString70())) = False Or chr = 22 Then
            e.Handled = True
        End If
    End Sub
End Class
