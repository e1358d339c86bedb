Namespace Utils
    ''' <summary>
    ''' Trasformazione lineare fra un intervallo grezzo [x1, x2] e un intervallo scalato [y1, y2]:
    ''' F porta il valore grezzo in quello scalato, Finv fa il contrario.
    ''' </summary>
    Public NotInheritable Class LinearTransformation

        Private ReadOnly mX1 As Double
        Private ReadOnly mY1 As Double
        Private ReadOnly mPendenza As Double

        ''' <summary>
        ''' Intervalli di ampiezza zero non sono ammessi (Scaling non li passa mai).
        ''' </summary>
        Public Sub New(ByVal rawLow As Double, ByVal rawHigh As Double, ByVal scaledLow As Double, ByVal scaledHigh As Double)
            If rawLow = rawHigh OrElse scaledLow = scaledHigh Then
                Throw New ArgumentException("Intervallo di ampiezza zero.")
            End If
            mX1 = rawLow
            mY1 = scaledLow
            mPendenza = (scaledHigh - scaledLow) / (rawHigh - rawLow)
        End Sub

        ''' <summary>
        ''' Valore scalato del valore grezzo x.
        ''' </summary>
        Public Function F(ByVal x As Double) As Double
            Return mY1 + (x - mX1) * mPendenza
        End Function

        ''' <summary>
        ''' Valore grezzo che dà il valore scalato y.
        ''' </summary>
        Public Function Finv(ByVal y As Double) As Double
            Return mX1 + (y - mY1) / mPendenza
        End Function

    End Class
End Namespace
