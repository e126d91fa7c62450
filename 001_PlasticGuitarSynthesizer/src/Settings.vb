' Serializable pair of tones, one for guitar and one for solo.
Option Explicit On
Option Strict On
Imports GuitarControls

<Serializable()> _
Public Structure Settings

    Public Guitar As Tone
    Public Solo As Tone

End Structure
