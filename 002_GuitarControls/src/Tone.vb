''' <summary>
''' Pairs a note index with an octave number so a pitch can be serialized.
''' </summary>
<Serializable()> Public Structure Tone
    Public Note As Byte
    Public Octave As Byte
End Structure
