' Fret buttons take single-bit values 1 to 16; the others take 17 to 20.
Option Explicit On
Option Strict On

Public Enum Button_Type As Byte

    Green = 1
    Red = 2
    Yellow = 4
    Blue = 8
    Orange = 16
    StarPower = 17
    Start = 18
    [Select] = 19
    PS = 20

End Enum
