''' <summary>
''' The unsigned counterpart of ValorExifRational: eight bytes split into a 32-bit numerator and
''' denominator in BitConverter's byte order, with both parts settable.
''' </summary>
Friend NotInheritable Class ValorExifURational

    Private _num As UInteger
    Private _denom As UInteger
    Public Property Numerador() As UInteger
        Get
            Return _num
        End Get
        Set(value As UInteger)
            _num = value
        End Set
    End Property
    Public Property Denominador() As UInteger
        Get
            Return _denom
        End Get
        Set(value As UInteger)
            _denom = value
        End Set
    End Property

    Public Sub New(ByVal numeroUInt64 As ULong)
        Me.New(BitConverter.GetBytes(numeroUInt64))
    End Sub
    Public Sub New(ByVal bytes() As Byte)
        Dim num(3) As Byte
        Dim denom(3) As Byte
        Array.Copy(bytes, 0, num, 0, 4)
        Array.Copy(bytes, 4, denom, 0, 4)
        _num = BitConverter.ToUInt32(num, 0)
        _denom = BitConverter.ToUInt32(denom, 0)
    End Sub
    ''' <summary>
    ''' The result is rounded to two decimals; a zero denominator gives infinity or NaN, not an
    ''' exception.
    ''' </summary>
    Public Function ToDouble() As Double
        Return Math.Round(Convert.ToDouble(_num) / Convert.ToDouble(_denom), 2)
    End Function
    Public Overrides Function ToString() As String
        Return Me.ToString("/")
    End Function
    ''' <summary>
    ''' The separator is inserted unchanged, so ":" gives "1:4".
    ''' </summary>
    Public Overloads Function ToString(ByVal separator As String) As String
        Return _num.ToString & separator & _denom.ToString
    End Function
End Class
