''' <summary>
''' Presents a pitch as a note drop-down plus an octave spinner, and reads or writes both together
''' as a Tone. The Load handler must run first: it fills twelve note names and limits the octave to
''' 0–5, starting at 1.
''' </summary>
Public Class ToneSelector

    Public Property Note() As Byte
        Get
            ' With no selection the getter returns 0, which cannot be told apart from A.
            If ddlNote.SelectedIndex = -1 Then Return 0

            Return ddlNote.SelectedIndex
        End Get
        Set(ByVal value As Byte)
            If ddlNote.Items.Count > 0 Then
                ' Runs only after Load has filled the list; a value above 11 makes SelectedIndex
                ' throw.
                ddlNote.SelectedIndex = value
            End If
        End Set
    End Property

    Public Property Octave() As Byte
        Get
            Return CByte(nudOctave.Value)
        End Get
        Set(ByVal value As Byte)
            nudOctave.Value = value
        End Set
    End Property

    Public Property Tone() As Tone
        Get
            Dim retVal As New Tone
            retVal.Note = Note
            retVal.Octave = Octave

            Return retVal
        End Get
        Set(ByVal value As Tone)
            ' If the list is still empty, the note is silently dropped while the octave is still
            ' applied.
            Note = value.Note
            Octave = value.Octave
        End Set
    End Property

    Private Sub ToneSelector_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ddlNote.Items.Clear()
        ' Indices count semitones upward from A, so C is 3 and G#/A♭ is 11.
        ddlNote.Items.Add("A")
        ddlNote.Items.Add("A♯/B♭")
        ddlNote.Items.Add("B")
        ddlNote.Items.Add("C")
        ddlNote.Items.Add("C♯/D♭")
        ddlNote.Items.Add("D")
        ddlNote.Items.Add("D♯/E♭")
        ddlNote.Items.Add("E")
        ddlNote.Items.Add("F")
        ddlNote.Items.Add("F♯/G♭")
        ddlNote.Items.Add("G")
        ddlNote.Items.Add("G#/A♭")
        ddlNote.SelectedIndex = 0

        With nudOctave
            .Minimum = 0
            .Value = 1
            .Maximum = 5
        End With
    End Sub
End Class
