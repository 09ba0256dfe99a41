' Main window partial class holding per-form counters, flags and text fields; the constructor
' builds the designer controls, and Dispose releases the component container before the base form.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Dim _clickCount As Integer = 0
    Dim _dragStartX As Integer = 0
    Dim _charCount As Integer = 0
    Dim _retryCount As Integer = 0
    Dim _pageCount As Integer = 0
    Dim _lastIndex As Integer = 0
    Dim _extensionHandled As Boolean = False
    Dim _hasError As Boolean = False
    Dim _cancelRequested As Boolean = False
    ''' <summary>
    ''' These string fields start from shared string-table lookups rather than literals, so their
    ''' initial values depend on that table.
    ''' </summary>
    Dim _currentFile As String = Automation.StringTable.GetString37()
    Dim _currentTypeKey As String = Automation.StringTable.GetString37()
    Dim _currentItem As ListViewItem = Nothing
    Dim _lastResult As String = Automation.StringTable.GetString151()
    Dim _errorCount As Integer = 0
    Dim _footerText As String = Automation.StringTable.GetString37()

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is still disposed even if releasing the components
        ' throws.
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
