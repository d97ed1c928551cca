Option Explicit On

''' <summary>
''' Two public fields visible program-wide; nothing in this module sets them.
''' </summary>
Module basErrorMsg
    Public strErrorMessage As String
    Public intError_OKButton As Integer = 0
End Module
