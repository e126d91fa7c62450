' Directions used by IGuitar's strum and D-pad events, valued from 0 (Up) to 4 (Rest).
Option Explicit On
Option Strict On

Public Enum Strum_Position As Byte

    Up
    Down
    Left
    Right
    Rest

End Enum
