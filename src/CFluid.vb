''' <summary>
''' A fluid added to a worksheet: a pure fluid (FluidType 2) or a mixture (FluidType 3) of
''' CPMixture components, whose fractions (0 to 1) are on the MixtureFractionType basis.
''' </summary>
Public Class CFluid

    Public FluidType As Integer
    Public MixtureFractionType As Integer
    Public FluidName As String
    Public FluidNameAlias As String
    Public CPFluidIR As Integer
    Public CPMixtureNumber As Integer
    Public CPMixture() As CCPMixture
    Public TemperatureUnits As String

    Public ReadOnly Property CPNumFluidsInMixture As Integer
        Get
            Return If(CPMixture Is Nothing, 0, CPMixture.Length)
        End Get
    End Property

    ''' <summary>
    ''' A copy to edit, sharing nothing with this fluid.
    ''' </summary>
    Public Function Clone() As CFluid
        Dim Copy As New CFluid
        Copy.ParseData(BuildData())
        Return Copy
    End Function

    Public Sub AddMixtureItem()
        ReDim Preserve CPMixture(CPNumFluidsInMixture)
        CPMixture(CPMixture.Length - 1) = New CCPMixture
    End Sub

    ''' <summary>
    ''' The text a worksheet keeps for this fluid: tab-separated fields, the components last in
    ''' groups of name, alias, IR and fraction. ParseData reads it back.
    ''' </summary>
    Public Function BuildData() As String
        Dim Fields As New List(Of String) From {FluidType, MixtureFractionType, FluidName, FluidNameAlias,
                                                CPFluidIR, CPMixtureNumber, TemperatureUnits, CPNumFluidsInMixture}
        For i As Integer = 0 To CPNumFluidsInMixture - 1
            With CPMixture(i)
                Fields.AddRange({.FluidName, .FluidNameAlias, .FluidIR, .MixtureFraction.ToString("R", Globalization.CultureInfo.InvariantCulture)})
            End With
        Next
        Return String.Join(vbTab, Fields)
    End Function

    Public Sub ParseData(ByVal Data As String)
        Dim Fields() As String = Data.Split(CChar(vbTab))
        FluidType = Integer.Parse(Fields(0))
        MixtureFractionType = Integer.Parse(Fields(1))
        FluidName = Fields(2)
        FluidNameAlias = Fields(3)
        CPFluidIR = Integer.Parse(Fields(4))
        CPMixtureNumber = Integer.Parse(Fields(5))
        TemperatureUnits = Fields(6)
        CPMixture = Nothing
        For i As Integer = 0 To Integer.Parse(Fields(7)) - 1
            AddMixtureItem()
            With CPMixture(i)
                .FluidName = Fields(8 + 4 * i)
                .FluidNameAlias = Fields(9 + 4 * i)
                .FluidIR = Integer.Parse(Fields(10 + 4 * i))
                .MixtureFraction = Single.Parse(Fields(11 + 4 * i), Globalization.CultureInfo.InvariantCulture)
            End With
        Next
    End Sub

End Class

''' <summary>
''' One component of a mixture.
''' </summary>
Public Class CCPMixture
    Public FluidName As String
    Public FluidNameAlias As String
    Public FluidIR As Integer
    Public MixtureFraction As Single
End Class
