' Provides a user control that edits a room's reverberation-time spectrum, its three dimensions
' and an accuracy setting, and writes accepted values back to the shared Room object. Each edit
' follows the same path: clone the current ReverberatorProps, change one field, run TestProps,
' then assign the clone back through Room.Properties and mark the room dirty, or restore the old
' value if the test fails. Spectrum edits are also checked by TestSpecLevels first. Spectrum edits
' and the calculation dialog report through the RoomChanged delegate, so callers must assign
' RoomChangedDelegate before either can happen.
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports GALVENIA.Spectrum
#Region " Main Form "
Public Class RoomCtrl
    Inherits System.Windows.Forms.UserControl


    Sub New(ByRef Room As Room, ByRef RoomSurfaces As RoomSurfaces)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _room = Room
        _roomSurfaces = RoomSurfaces

        SetUp()
        ' Add any initialization after the InitializeComponent() call

    End Sub    'Sub New
    Private _room As Room

    Private _roomSurfaces As RoomSurfaces


    ''' <summary>
    ''' Four-pixel black pen used only by the Paint handler to outline the control.
    ''' </summary>
    Private _penRect As New Pen(Color.Black, 4)


    Private _colHighlight As Color = Color.Magenta

    ''' <summary>
    ''' Text held by the box that last got focus, so txt_Leave can put it back when the new entry is
    ''' rejected.
    ''' </summary>
    Private _saveTxtVal As String


    Private _roomChangedDelegate As RoomChanged

    Private Sub SetUp()

        'set up spec control
        specRT.Spectrum = _room.Properties.RT

        specRT.SpectrumChangedDelegate = New SpecControl.SpectrumChanged(AddressOf SpectrumChanged)


        lblRoom.BackColor = ColScheme.MainLabels

        lblLevel.BackColor = ColScheme.dBBack

        ' ResetLevel reads _room, so _room must be assigned before SetUp runs.
        ResetLevel()

        txtLength.Text = Format(_room.Properties.Length, "#.#")
        txtWidth.Text = Format(_room.Properties.Width, "#.#")
        txtHeight.Text = Format(_room.Properties.Height, "#.#")

        AddHandler txtHeight.Enter, AddressOf txt_Enter
        AddHandler txtLength.Enter, AddressOf txt_Enter
        AddHandler txtWidth.Enter, AddressOf txt_Enter

        AddHandler txtHeight.Leave, AddressOf txt_Leave
        AddHandler txtLength.Leave, AddressOf txt_Leave
        AddHandler txtWidth.Leave, AddressOf txt_Leave

        ' The combo holds "1" to "5", so list index i maps to accuracy i + 1.
        cmbAccuracy.Items.Clear()

        Dim i As Integer
        For i = 1 To 5
            cmbAccuracy.Items.Add(Format(i, "#"))
        Next

        ' Accuracy must be 1 to 5 here, or the index falls outside the list; setting the index
        ' also raises cmbAccuracy_SelectedIndexChanged.
        cmbAccuracy.SelectedIndex = _room.Properties.Accuracy - 1

        PositionControls()


    End Sub    'SetUp

    WriteOnly Property RoomChangedDelegate() As RoomChanged

        Set(ByVal Value As RoomChanged)
            _roomChangedDelegate = Value
        End Set

    End Property
    ''' <summary>
    ''' Lays controls out from specRT's size with 10-pixel margins, so the control's own width and
    ''' height follow the spectrum control and the dimensions group.
    ''' </summary>
    Private Sub PositionControls()

        specRT.Left = 10
        Me.Width = specRT.Left + specRT.Width + 10

        lblLevel.Left = Me.Width - 10 - lblLevel.Width


        gpDimensions.Top = specRT.Top + specRT.Height + 20

        lblAccuracy.Top = gpDimensions.Top + 10
        lblAccuracy.Left = gpDimensions.Left + gpDimensions.Width + 20

        cmbAccuracy.Top = lblAccuracy.Top
        cmbAccuracy.Left = lblAccuracy.Left + lblAccuracy.Width + 1

        ' Bottom-aligns the button with the group box, 4 pixels inside, and stretches it from the
        ' label's left edge to the combo's right edge.
        cmdCalcReverb.Top = gpDimensions.Top + gpDimensions.Height - cmdCalcReverb.Height - 4
        cmdCalcReverb.Left = lblAccuracy.Left
        cmdCalcReverb.Width = cmbAccuracy.Left + cmbAccuracy.Width - cmdCalcReverb.Left

        Me.Height = gpDimensions.Top + gpDimensions.Height + 20

    End Sub    'PositionControls

    Private Sub RoomCtrl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint


        e.Graphics.DrawRectangle(_penRect, Me.DisplayRectangle)


    End Sub

#Region " Text-Box entry "
    Private Sub txt_Enter(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim txt As TextBox = CType(sender, TextBox)

        _saveTxtVal = txt.Text

        txt.ForeColor = _colHighlight

    End Sub    'txt_Enter

    Private Sub txt_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim txt As TextBox
        Dim Val As Single

        txt = CType(sender, TextBox)


        txt.ForeColor = Color.Black


        ' Entries that are not numeric, or whose value is zero or below, fall through to restoring
        ' _saveTxtVal.
        If IsNumeric(txt.Text) Then

            ' The local named Val hides Visual Basic's Val function, so it is called through the
            ' VB alias.
            Val = CSng(VB.Val(txt.Text))
            If Val > 0 Then
                Dim RP As ReverberatorProps
                Dim FoundProp As Boolean

                RP = _room.Properties.Clone

                FoundProp = False


                ' The box is matched by control name; a box with any other name is left unchanged
                ' with no restore.
                Select Case txt.Name

                    Case "txtHeight"
                        RP.Height = Val
                        FoundProp = True

                    Case "txtWidth"
                        RP.Width = Val
                        FoundProp = True

                    Case "txtLength"
                        RP.Length = Val
                        FoundProp = True

                End Select

                If FoundProp Then
                    If TestProps(RP) Then
                        _room.Properties = RP
                        ResetLevel()
                        _room.Dirty = True
                    Else

                        txt.Text = _saveTxtVal

                    End If

                End If

            Else
                txt.Text = _saveTxtVal
            End If
        Else
            txt.Text = _saveTxtVal
        End If

    End Sub    'txt_Leave
#End Region

#Region " Accuracy and Dimensions "

    Private Sub cmbAccuracy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAccuracy.SelectedIndexChanged

        Dim RP As ReverberatorProps


        ' The edit goes to a clone, so a rejected accuracy leaves the room's properties as they
        ' were.
        RP = _room.Properties.Clone

        RP.Accuracy = cmbAccuracy.SelectedIndex + 1

        If TestProps(RP) Then

            _room.Properties = RP

            _room.Dirty = True

        End If

    End Sub

#End Region


#Region " Spectrum Changes "

    Private Sub SpectrumChanged(ByVal sender As GALVENIA.Spectrum.SpecControl)


        ' A failed level check, or a failed property check below, calls UndoChange so the control
        ' returns to the last accepted spectrum.
        If TestSpecLevels(specRT.Spectrum) = False Then

            specRT.UndoChange()

            Exit Sub

        Else

            'dont think new room - just parameters for filter
            Dim RP As ReverberatorProps
            RP = _room.Properties.Clone

            RP.RT = specRT.Spectrum

            If TestProps(RP) Then

                _room.Properties = RP

                ResetLevel()

                _roomChangedDelegate.Invoke(Me)

                _room.Dirty = True


            Else
                specRT.UndoChange()
                Exit Sub
            End If

        End If



    End Sub    'SpectrumChanged
#End Region

#Region " Display properties "

    Public Sub ResetLevel()

        lblLevel.Text = _room.LevelText()

    End Sub    'ResetLevel
#End Region

#Region " Test Room Properties "

    ''' <summary>
    ''' Passes the clone to Primes.AveragingClosestTo with a target computed from its volume,
    ''' surface area and the sample rate, and rejects the properties when that call returns Nothing.
    ''' Example: volume 60, surface area 94 and rate 44100 give 4 × 60 / 94 × 44100 / 343 ≈ 328.3.
    ''' </summary>
    Private Function TestProps(ByVal P As ReverberatorProps) As Boolean

        Dim FilterKR As Single
        Dim SampleRate As Double
        Dim DelayNs()() As Integer

        SampleRate = _room.Reverberator.Rate
        ' A reverberator rate of zero falls back to Settings.StdRate, so the target is never
        ' computed from a zero rate.
        If SampleRate = 0 Then SampleRate = Settings.StdRate


        FilterKR = 4 * P.Volume / P.SurfaceArea * SampleRate / 343


        DelayNs = Primes.AveragingClosestTo(FilterKR, P.NFilterDelays)


        If DelayNs Is Nothing Then

            MessageBox.ShowBox("Invalid room properties.  Room may be too small.", MessageBoxButtons.OK)
            Return False

        Else

            Return True

        End If

    End Function

    ''' <summary>
    ''' Only entries with Status 0 are checked; each of those must have a level above zero, and
    ''' entries with any other status are skipped.
    ''' </summary>
    Private Function TestSpecLevels(ByVal S As CPBSpectrum) As Boolean

        Dim Levels() As SpecValue
        Dim i As Integer

        Levels = S.Levels

        For i = 0 To Levels.Length - 1
            If Levels(i).Status = 0 Then
                If Levels(i).Level <= 0 Then


                    MessageBox.ShowBox("Invalid reverberation time.", MessageBoxButtons.OK)

                    Return False
                End If
            End If
        Next

        Return True

    End Function

#End Region

#Region " Calculate Reverberation Time "

    Private Sub cmdCalcReverb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCalcReverb.Click


        Dim Frm As New frmCalcReverb(_roomSurfaces)

        Dim S As RoomSurfaces

        ' The surface set has no volume yet, so the dialog starts from the room's current volume.
        If _roomSurfaces.RoomVolume = 0 Then

            Frm.SetVolume(_room.Properties.Volume)

        End If

        Frm.ShowDialog()

        ' Only an OK result replaces the stored surfaces and the RT spectrum; any other result
        ' leaves both as they were. This path does not call TestProps.
        If Frm.DialogResult = Windows.Forms.DialogResult.OK Then

            S = Frm.RoomSurfaces()

            _roomSurfaces = S

            specRT.Spectrum = S.RT()

            ' Set through Properties, so a connected room rebuilds its reverberator with the new RT.
            Dim RP As ReverberatorProps = _room.Properties.Clone
            RP.RT = S.RT()
            _room.Properties = RP

            ResetLevel()

            _roomChangedDelegate.Invoke(Me)

            _room.Dirty = True

        End If
        ' Disposed on every path, because a form shown with ShowDialog is not disposed when it
        ' closes.
        Frm.Dispose()

    End Sub


#End Region

    ''' <summary>
    ''' Signature of the callback invoked after an accepted spectrum change or an accepted
    ''' calculation.
    ''' </summary>
    Public Delegate Sub RoomChanged(ByVal sender As RoomCtrl)

End Class    'RoomCtrl
#End Region
