''' <summary>
''' The words of an Intel hex file, one value per address, in the order the records come; sort
''' orders them. Entry 0 is a placeholder for address 0, kept only while initCero says that
''' address 0 holds data.
''' </summary>
Public Class HexPic
    Public confPresent As Boolean
    Public initCero As Boolean
    Public dir() As Integer = {0}
    Public val() As Integer = {&HFFFF}
    ''' <summary>
    ''' After sort: val(ind(i)) is the value at dir(i).
    ''' </summary>
    Public ind() As Integer = {}

    Private baseAddr As Integer = 0
    Private pos As New Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' Reads one record: data, extended segment or linear address, end of file. Each 16-bit word
    ''' takes the byte at its even address as its low byte. Returns False with a message for a
    ''' line it can't take.
    ''' </summary>
    Public Function Add(line As String, nomPic As String, np1012 As Boolean, limit1 As Integer, limit2 As Integer,
                        np1216 As Boolean, ByRef msg As String) As Boolean
        msg = ""
        line = Trim(line)
        If Not line.StartsWith(":") Then
            msg = "Line without ':' in hex file: " & line
            Return False
        End If
        Dim b((line.Length - 1) \ 2 - 1) As Byte
        Try
            For i As Integer = 0 To b.Length - 1
                b(i) = Convert.ToByte(line.Substring(1 + 2 * i, 2), 16)
            Next
        Catch ex As Exception
            msg = "Not a hex record: " & line
            Return False
        End Try
        If b.Length < 5 OrElse b.Length <> b(0) + 5 Then
            msg = "Wrong record length in hex file: " & line
            Return False
        End If
        Dim sum As Integer = 0
        For Each x As Byte In b
            sum += x
        Next
        If (sum And &HFF) <> 0 Then
            msg = "Checksum error in hex file: " & line
            Return False
        End If
        Select Case b(3)
            Case 0
                For i As Integer = 0 To b(0) - 1
                    Dim a As Integer = baseAddr + b(1) * 256 + b(2) + i
                    ' Word-addressed parts count one address per word.
                    Dim w As Integer = If(np1012, a \ 2, a And Not 1)
                    Dim k As Integer
                    If Not pos.TryGetValue(w, k) Then
                        If w = 0 Then
                            k = 0
                        Else
                            k = dir.Length
                            ReDim Preserve dir(k), val(k)
                            dir(k) = w
                            val(k) = &HFFFF
                        End If
                        pos(w) = k
                    End If
                    If (a And 1) = 0 Then
                        val(k) = (val(k) And &HFF00) Or b(4 + i)
                    Else
                        val(k) = (val(k) And &HFF) Or (CInt(b(4 + i)) << 8)
                    End If
                    If w >= limit1 OrElse w = limit2 Then confPresent = True
                Next
                initCero = pos.ContainsKey(0)
            Case 2
                baseAddr = (b(4) * 256 + b(5)) << 4
            Case 4
                baseAddr = (b(4) * 256 + b(5)) << 16
            Case 1, 3, 5
            Case Else
                msg = "Unknown record type in hex file: " & line
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Orders the addresses; ind tells where each one's value is in val.
    ''' </summary>
    Public Sub sort()
        Dim keys As Integer() = CType(dir.Clone(), Integer())
        ind = Enumerable.Range(0, dir.Length).ToArray()
        Array.Sort(keys, ind)
        dir = keys
    End Sub
End Class
