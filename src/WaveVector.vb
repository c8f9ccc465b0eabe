''' <summary>
''' Wave Vector class contains value of vector with X and Y components
''' </summary>
Public Class WaveVector
    Public x As Double
    Public y As Double
    ''' <summary>
    ''' Phase is in radians, as Math.Cos and Math.Sin expect.
    ''' </summary>
    Public Sub New(ByVal Amplitude As Double, ByVal Phase As Double)
        x = Amplitude * Math.Cos(Phase)
        y = Amplitude * Math.Sin(Phase)
    End Sub

    Public Sub New()
        x = 0
        y = 0
    End Sub

    Public ReadOnly Property Amplitude As Double
        Get
            Amplitude = Math.Sqrt(x * x + y * y)
        End Get
    End Property

    ''' <summary>
    ''' Builds a new vector and leaves both operands unchanged. Amplitude 1 at phases 0 and pi sums
    ''' to amplitude 0.
    ''' </summary>
    Public Overloads Shared Operator +(ByVal wv1 As WaveVector, ByVal wv2 As WaveVector) As WaveVector
        Dim s As New WaveVector
        s.x = wv1.x + wv2.x
        s.y = wv1.y + wv2.y
        Return s
    End Operator
End Class
