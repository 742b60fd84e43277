Imports System.IO

Namespace Global.LorroZo.TELTANORNetBase

    Public Delegate Sub ParameterlessCallback()

    ''' <summary>
    ''' What the control center tells the program about the signed-on user.
    ''' </summary>
    Public Class TELTANORClass
        Public Shared Property UserYear As String = ""
        Public Shared Property UserDiNo As Integer
    End Class

    Public Module TELTANORGlobal

        ''' <summary>
        ''' The user's data folder on this machine, as the control center gives it.
        ''' </summary>
        Public Property TELTANORPathDataQCCUser As String = ""

        ''' <summary>
        ''' The icon art of the suite is not part of this program: every name gives a blank 16 x 16
        ''' placeholder icon.
        ''' </summary>
        Public Function GetTELTANORIcon(ByVal iconName As String) As Icon
            Return New Icon(New MemoryStream(_blankIcon))
        End Function

        Private ReadOnly _blankIcon As Byte() = BlankIconFile()

        ''' <summary>
        ''' An .ico file of one transparent 16 x 16 image.
        ''' </summary>
        Private Function BlankIconFile() As Byte()
            Const SIDE As Integer = 16
            Using ms As New MemoryStream, w As New BinaryWriter(ms)
                Dim pixelBytes As Integer = SIDE * SIDE * 4, maskBytes As Integer = SIDE * 4
                ' ICONDIR and its one ICONDIRENTRY
                w.Write(CShort(0)) : w.Write(CShort(1)) : w.Write(CShort(1))
                w.Write(CByte(SIDE)) : w.Write(CByte(SIDE)) : w.Write(CByte(0)) : w.Write(CByte(0))
                w.Write(CShort(1)) : w.Write(CShort(32)) : w.Write(40 + pixelBytes + maskBytes) : w.Write(22)
                ' BITMAPINFOHEADER (the height counts the image and its mask), transparent pixels
                w.Write(40) : w.Write(SIDE) : w.Write(SIDE * 2) : w.Write(CShort(1)) : w.Write(CShort(32))
                w.Write(0) : w.Write(pixelBytes + maskBytes) : w.Write(0) : w.Write(0) : w.Write(0) : w.Write(0)
                w.Write(New Byte(pixelBytes - 1) {})
                w.Write(Enumerable.Repeat(CByte(255), maskBytes).ToArray())
                w.Flush()
                Return ms.ToArray()
            End Using
        End Function

    End Module

End Namespace
