' Stand-in for the XLogic device, which these machines lack. It plays the device on its standard
' input and output; socat puts it on a pseudo-terminal named COMn (see README.md). It answers what
' MainWindow sends: "P" gets "P"; "I" gets "I" and the identity text; "C" gets "C", then "D", the
' sample count as two bytes (low byte first), the samples and a closing "D". The samples are the
' bytes of the file named on the command line, read at each capture, at most 65535 of them, as many
' as the count can give.
' The rate and size that MainWindow writes after "C" as digits are passed over.
Imports System.IO

Module Device
    Sub Main(ByVal args() As String)
        Dim input As Stream = Console.OpenStandardInput()
        Dim output As Stream = Console.OpenStandardOutput()
        Dim b As Integer = input.ReadByte()

        Do While b >= 0
            Dim reply As New MemoryStream
            Select Case ChrW(b)
                Case "P"c
                    reply.WriteByte(AscW("P"c))
                Case "I"c
                    Dim ident() As Byte = Text.Encoding.ASCII.GetBytes("IStand-in")
                    reply.Write(ident, 0, ident.Length)
                Case "C"c
                    Dim samples() As Byte = File.ReadAllBytes(args(0))
                    Dim count As Integer = Math.Min(samples.Length, 65535)
                    reply.WriteByte(AscW("C"c))
                    reply.WriteByte(AscW("D"c))
                    reply.WriteByte(count And 255)
                    reply.WriteByte(count >> 8)
                    reply.Write(samples, 0, count)
                    reply.WriteByte(AscW("D"c))
            End Select
            output.Write(reply.ToArray(), 0, reply.Length)
            output.Flush()
            b = input.ReadByte()
        Loop
    End Sub
End Module
