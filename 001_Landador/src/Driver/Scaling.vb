Namespace Driver
    ''' <summary>
    ''' Definisce come i valori letti dal device sono scalati sulla variabile
    ''' </summary>
Public Class Scaling
    ''' <summary>
    ''' The defaults map raw 0..1000 onto scaled 0..1000.
    ''' </summary>
    Private mEnabled As Boolean
    Private mRowHigh As Double = 1000
    Private mRowLow As Double = 0
    Private mScaledHigh As Double = 1000
    Private mScaledLow As Double = 0
    Private mParent As Variabile
    ''' <summary>
    ''' The setters rebuild mConversion; until one runs, it is built from the default ranges above.
    ''' </summary>
    Private mConversion As Utils.LinearTransformation = New Utils.LinearTransformation(mRowLow, mRowHigh, mScaledLow, mScaledHigh)

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Costruisce il modello;
    ''' </summary>
    Sub New(ByVal variable As Variabile)
        mParent = variable
    End Sub

    Property ScaledLow() As Double
        Get
            Return mScaledLow
        End Get

        Set(ByVal Value As Double)
            mScaledLow = Value
            CheckConversion()
        End Set
    End Property

    Property ScaledHigh() As Double
        Get
            Return mScaledHigh
        End Get

        Set(ByVal Value As Double)
            mScaledHigh = Value
            CheckConversion()
        End Set
    End Property

    Property RowLow() As Double
        Get
            Return mRowLow
        End Get

        Set(ByVal Value As Double)
            mRowLow = Value
            CheckConversion()
        End Set
    End Property


    Property RowHigh() As Double
        Get
            Return mRowHigh
        End Get

        Set(ByVal Value As Double)
            mRowHigh = Value
            CheckConversion()
        End Set
    End Property

    Property Enabled() As Boolean
        Get
            Return mEnabled
        End Get

        Set(ByVal Value As Boolean)
            mEnabled = Value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Property Parent() As Variabile
        Get
            Return mParent
        End Get
        Set(ByVal Value As Variabile)
            mParent = Value
        End Set
    End Property

    Private Sub CheckConversion()
        ' A zero-width raw or scaled range is skipped, leaving the previous conversion in place.
        ' Setting the four bounds one by one can pass through such states.
        If mRowLow <> mRowHigh AndAlso mScaledLow <> mScaledHigh Then
            mConversion = New Utils.LinearTransformation(mRowLow, mRowHigh, mScaledLow, mScaledHigh)
        End If
    End Sub

    ''' <summary>
    ''' Calcola il valore scalato in base alla conversione scalata
    ''' </summary>
    Public Function GetScaledValue(ByVal value As Object) As Object
        ' Values pass through unchanged when scaling is disabled or the variable is not a plain
        ' type. Parent must be set whenever Enabled is True.
        If Not mEnabled OrElse Not mParent.IsPlainType() Then
            Return value
        Else
            ' The value must be convertible to Double, or CType throws.
            Return mConversion.F(CType(value, Double))
        End If
    End Function


    ''' <summary>
    ''' Calcola il valore letto da memoria che origina il valore scalato;
    ''' </summary>
    Public Function GetRowValue(ByVal value As Object) As Object
        If Not mEnabled OrElse Not mParent.IsPlainType() Then
            Return value
        Else
            ' Inverse of GetScaledValue, used to turn a scaled value back into the raw value to
            ' store in the device.
            Return mConversion.Finv(CType(value, Double))
        End If
    End Function

End Class
End Namespace
