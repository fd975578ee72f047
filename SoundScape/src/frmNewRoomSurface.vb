''' <summary>
''' Collects a name, an area and a wall finish for a room surface, starting either blank on the
''' first item of a new WallFinishLibrary or pre-filled from an existing surface. The constructor
''' calls SetUp to fill the controls. The OK handler sets DialogResult only when every check passes.
''' The caller then reads RoomSurface(), which builds a new surface from the current control values.
''' </summary>
Public Class frmNewRoomSurface
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal CurrentSurface As RoomSurface)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.ShowInTaskbar = False
        SetUp(CurrentSurface)
    End Sub

#End Region


    Public Sub SetUp(ByVal CurrentSurface As RoomSurface)
        Dim WFLibrary As New WallFinishLibrary
        If (CurrentSurface Is Nothing) Then
            ' Indexes group 0, item 0, so the library needs at least one group holding at least
            ' one item.
            LibrarySelector.SetUp( _
                WFLibrary, _
                WFLibrary.Groups(0).Items(0))
        Else
            Me.Text = "Edit Room Surface:"
            txtSurfaceName.Text = CurrentSurface.Name
            ' CStr writes the area in the decimal form of the culture, which CSng reads back.
            txtSurfaceArea.Text = CStr(CurrentSurface.Area)
            'specify current material properties
            LibrarySelector.SetUp( _
                WFLibrary, _
                CurrentSurface.Finish)
        End If
    End Sub


    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If txtSurfaceName.Text = "" Then
            MessageBox.ShowBox("Surface name cannot be blank", MessageBoxButtons.OK)
            Exit Sub
        End If

        If txtSurfaceArea.Text = "" Then
            MessageBox.ShowBox("No surface area supplied", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' Checked before the CSng below, so that conversion only sees text that IsNumeric accepts.
        If IsNumeric(txtSurfaceArea.Text) = False Then
            MessageBox.ShowBox("Incorrect surface area", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' Zero and negative areas such as "0" or "-2.5" are rejected. Each failed check exits with
        ' DialogResult unchanged, so the form stays open.
        If CSng(txtSurfaceArea.Text) <= 0 Then
            MessageBox.ShowBox("Incorrect surface area", MessageBoxButtons.OK)
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub


    Public Function RoomSurface() As RoomSurface
        ' Only the numeric check is repeated here; the blank-name and positive-area checks run
        ' only in cmdOK_Click.
        If IsNumeric(txtSurfaceArea.Text) = True Then
            RoomSurface = New RoomSurface( _
                txtSurfaceName.Text, _
                CSng(txtSurfaceArea.Text), _
                LibrarySelector.SelectedItem)
        Else
            RoomSurface = Nothing
        End If
    End Function

End Class
