' Declares a two-value format enumeration, where Long is 0 and Short is 1 by default.
Option Strict On

Imports System.Windows.Forms


Namespace DateTimePickerControl

    Public Enum DateTimePickerFormat
        ''' <summary>
        ''' Brackets let the reserved keywords Long and Short serve as member names.
        ''' </summary>
        [Long]
        [Short]
    End Enum

End Namespace
