Imports System
Imports System.Windows.Forms

''' <summary>
''' All state is shared, so every control wired here uses the same cursors and target flag.
''' </summary>
Public Class SetDragDrop

    Private Shared _noDropCursor As Cursor
    Private Shared _linkCursor As Cursor
    Private Shared _currentControlIsTarget As Boolean = False

    Public Shared Sub SetCursor(ByVal Con As Control)

        Dim ctl As Control
        Dim dd As SetDragDrop

        For Each ctl In Con.Controls
            ' Skipped PictureBoxes still accept drops; only their handlers are left off.
            ctl.AllowDrop = True

            'Let the partition paths handle their own label position cursor 
            'otherwise the parent will mask the child 
            If Con.GetType Is GetType(SoundPathCtrl) And ctl.GetType Is GetType(PictureBox) Then Continue For

            ' Only direct children are wired, not their own children.
            AddHandler ctl.DragOver, AddressOf DragOver
            AddHandler ctl.GiveFeedback, AddressOf SetCursorFeedback
        Next

        AddHandler Con.DragOver, AddressOf DragOver
        AddHandler Con.GiveFeedback, AddressOf SetCursorFeedback

        'Set up the cursors to use
        If _noDropCursor Is Nothing Then
            ' An instance is made only for its type. Cursors load from embedded resources scoped
            ' to its namespace, once only.
            dd = New SetDragDrop
            _noDropCursor = New Cursor(dd.GetType, "H_MOVE.CUR")
            _linkCursor = New Cursor(dd.GetType, "H_WE.CUR")
        End If

    End Sub

    ''' <summary>
    ''' Reports no drop effect. A handler added later to the same control can set another effect.
    ''' </summary>
    Private Shared Sub DragOver(ByVal sender As Object, ByVal e As DragEventArgs)
        'Set the Effect property to specify the effect that the user has chosen.
        e.Effect = DragDropEffects.None
    End Sub

    Private Shared Sub SetCursorFeedback(ByVal sender As Object, ByVal e As GiveFeedbackEventArgs)
        'Use custom cursors to overwrite the default mouse pointers when a drag occurs.
        e.UseDefaultCursors = False
        ' The flag is set from outside through CurrentControlIsTarget.
        If _currentControlIsTarget Then
            Cursor.Current = _linkCursor
        Else
            Cursor.Current = _noDropCursor
        End If
    End Sub

    Public Shared Property NoDropCursor() As Cursor
        Get
            Return _noDropCursor
        End Get
        Set(ByVal Value As Cursor)
            _noDropCursor = Value
        End Set
    End Property
    Public Shared Property LinkCursor() As Cursor
        Get
            Return _linkCursor
        End Get
        Set(ByVal Value As Cursor)
            _linkCursor = Value
        End Set
    End Property

    Public Shared Property CurrentControlIsTarget() As Boolean
        Get
            Return _currentControlIsTarget
        End Get
        Set(ByVal Value As Boolean)
            _currentControlIsTarget = Value
        End Set
    End Property

    Public Shared ReadOnly Property ActiveButtonCursor() As Cursor
        Get
            Return Cursors.Hand
        End Get
    End Property

End Class
