Namespace Global.TTtext.FRW

    ''' <summary>
    ''' The screens' text box; NumericValue is its number for the Double columns (0 when empty).
    ''' </summary>
    Public Class TTtext
        Inherits TextBox

        Public ReadOnly Property NumericValue As Double
            Get
                Dim DblValue As Double
                If Double.TryParse(Trim(Text), Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, DblValue) Then Return DblValue
                Return 0
            End Get
        End Property
    End Class

End Namespace
