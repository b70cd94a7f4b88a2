' Replacement of the CRC library HurcoCRC used for the coin acceptor/hopper frames (bmAVM03.vb):
' CRC-16 with polynomial 0x8005, start 0xFFFF, not reflected, over the bytes after the 5A header.
Namespace HurcoCRC

    Public Class CRC16CCITT

        Public Enum InitialCRCValue
            NonZero1 = &HFFFF
        End Enum

        Private ReadOnly miInit As Integer

        Public Sub New(ByVal pInit As InitialCRCValue)
            miInit = pInit
        End Sub

        ''' <summary>The CRC of the bytes as {low byte, high byte}.</summary>
        Public Function ComputeCheckSumBytes(ByVal pBytes As Byte()) As Byte()
            Dim crc = miInit
            For Each b In pBytes
                crc = crc Xor (CInt(b) << 8)
                For i = 1 To 8
                    crc = If((crc And &H8000) <> 0, (crc << 1) Xor &H8005, crc << 1) And &HFFFF
                Next
            Next
            Return New Byte() {CByte(crc And &HFF), CByte(crc >> 8)}
        End Function

    End Class

End Namespace
