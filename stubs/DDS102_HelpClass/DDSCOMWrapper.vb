' Stand-in for the DDS102_HelpClass helper assembly (DDSCOMWrapper), which is not to be had.
' It hands each deal to Bo Haglund's double dummy solver as Debian's libdds0 serves it
' (CalcDDtable in libdds.so.0); every number it returns comes from that library.
Imports System.Runtime.InteropServices

Public Class DDSCOMWrapper
    Private Structure DdTableDeal
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Public Cards() As Integer
    End Structure
    Private Structure DdTableResults
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Public ResTable() As Integer
    End Structure

    <DllImport("libdds.so.0")>
    Private Shared Function CalcDDtable(tableDeal As DdTableDeal, ByRef tablep As DdTableResults) As Integer
    End Function

    ''' <summary>
    ''' deal(hand N, E, S, W; suit S, H, D, C) holds rank bits 2 to 14. result(strain S, H, D,
    ''' C, NT; hand N, E, S, W) gets the tricks. Returns CalcDDtable's code (1 is success).
    ''' </summary>
    Public Function CalculateDeal(deal(,) As Integer, result(,) As Integer) As Integer
        Dim tableDeal As New DdTableDeal With {.Cards = New Integer(15) {}}
        Dim table As New DdTableResults With {.ResTable = New Integer(19) {}}
        For hand As Integer = 0 To 3
            For suit As Integer = 0 To 3
                tableDeal.Cards(4 * hand + suit) = deal(hand, suit)
            Next
        Next
        Dim code As Integer = CalcDDtable(tableDeal, table)
        For strain As Integer = 0 To 4
            For hand As Integer = 0 To 3
                result(strain, hand) = table.ResTable(4 * strain + hand)
            Next
        Next
        Return code
    End Function
End Class
