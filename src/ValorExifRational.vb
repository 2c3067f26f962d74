''' <summary>
''' Holds a signed rational as two 32-bit integers taken from eight bytes. Bytes 0 to 3 give the
''' numerator and bytes 4 to 7 the denominator, read in BitConverter's platform byte order.
''' </summary>
Friend NotInheritable Class ValorExifRational
    Private _num As Integer
    Private _denom As Integer
    Public ReadOnly Property Numerador() As Integer
        Get
            Return _num
        End Get
    End Property
    Public ReadOnly Property Denominador() As Integer
        Get
            Return _denom
        End Get
    End Property
    ''' <summary>
    ''' On a little-endian machine the low 32 bits become the numerator, so (2L &lt;&lt; 32) Or 3
    ''' gives 3/2.
    ''' </summary>
    Public Sub New(ByVal numeroInt64 As Long)
        Me.New(BitConverter.GetBytes(numeroInt64))
    End Sub
    ''' <summary>
    ''' An array shorter than eight bytes makes Array.Copy throw.
    ''' </summary>
    Public Sub New(ByVal bytes() As Byte)
        Dim num(3) As Byte
        Dim denom(3) As Byte
        Array.Copy(bytes, 0, num, 0, 4)
        Array.Copy(bytes, 4, denom, 0, 4)
        _num = BitConverter.ToInt32(num, 0)
        _denom = BitConverter.ToInt32(denom, 0)
    End Sub
    ''' <summary>
    ''' This uses Double division, so a zero denominator yields infinity or NaN rather than an
    ''' exception, and 1/3 gives 0.33.
    ''' </summary>
    Public Function ToDouble() As Double
        Return Math.Round((Convert.ToDouble(_num) / Convert.ToDouble(_denom)), 2)
    End Function
    Public Overloads Function ToString(ByVal separator As String) As String
        Return _num.ToString & separator & _denom.ToString
    End Function
    Public Overrides Function ToString() As String
        Return Me.ToString("/")
    End Function
End Class
