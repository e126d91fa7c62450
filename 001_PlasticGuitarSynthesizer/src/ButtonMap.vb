' Pairs an integer index with a guitar button value.
Option Explicit On
Option Strict On

Public Structure ButtonMap

    Public index As Integer
    Public Button As Button_Type

End Structure
