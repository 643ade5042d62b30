' Declares a native cdecl function returning an integer, with no managed body.
Imports System.Runtime.InteropServices

Public Class abbb
    <DllImport("ActivationInterface.dll", EntryPoint:="checkActivation", CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function checkActivation() As Integer
    End Function

End Class
