Option Explicit On

Imports System.Runtime.CompilerServices

''' <summary>
''' RtlMoveMemory 形式のメモリコピー（マネージドで行う）。
''' バイト側の引数は配列の要素を ByRef で受け、その要素から IntVal_Length バイトを読み書きする。
''' 配列の残りが IntVal_Length バイトに足りることは呼び出し側が保証する。
''' 数値側の大きさを超える長さは例外にする（呼び出し側の Try / On Error で受ける）。
''' </summary>
Module Mdl_API

    ''' <summary>Integer の下位から IntVal_Length バイトを ByteRef_Dest の位置へコピーする</summary>
    Public Sub CopyMemory_B_I(ByRef ByteRef_Dest As Byte, ByVal IntVal_Source As Integer, ByVal IntVal_Length As Integer)
        CheckLength(IntVal_Length, 4)
        Unsafe.CopyBlockUnaligned(ByteRef_Dest, Unsafe.As(Of Integer, Byte)(IntVal_Source), CUInt(IntVal_Length))
    End Sub

    ''' <summary>ByteRef_Source の位置から IntVal_Length バイトを Integer の下位へコピーする</summary>
    Public Sub CopyMemory_I_B(ByRef IntRef_Dest As Integer, ByRef ByteRef_Source As Byte, ByVal IntVal_Length As Integer)
        CheckLength(IntVal_Length, 4)
        Unsafe.CopyBlockUnaligned(Unsafe.As(Of Integer, Byte)(IntRef_Dest), ByteRef_Source, CUInt(IntVal_Length))
    End Sub

    ''' <summary>ByteRef_Source の位置から IntVal_Length バイトを Short の下位へコピーする</summary>
    Public Sub CopyMemory_S_B(ByRef ShtRef_Dest As Short, ByRef ByteRef_Source As Byte, ByVal IntVal_Length As Integer)
        CheckLength(IntVal_Length, 2)
        Unsafe.CopyBlockUnaligned(Unsafe.As(Of Short, Byte)(ShtRef_Dest), ByteRef_Source, CUInt(IntVal_Length))
    End Sub

    Private Sub CheckLength(ByVal IntVal_Length As Integer, ByVal IntVal_MaxLength As Integer)
        If IntVal_Length < 0 OrElse IntVal_MaxLength < IntVal_Length Then
            Throw New ArgumentOutOfRangeException(NameOf(IntVal_Length))
        End If
    End Sub

End Module
