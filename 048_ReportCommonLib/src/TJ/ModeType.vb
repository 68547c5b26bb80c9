Namespace TJ
Public Enum AutoMode
    None = 0
    Auto = 1
    Water = 2
    ' the modes that 021's water-supply report window (ChaKanReportForm) names; the values are chosen here (next free
    ' bits), so they match none of the modes above
    cjcb = 4
    AotuCal2 = 8

End Enum
''' <summary>
''' No member is 0, so an unset value matches neither name.
''' </summary>
Public Enum ResultMode
    TJ = 1
    Rebar = 2
    ''' <summary>
    ''' Results of the split (拆分/water) project calculation, which writes civil results: the TJ
    ''' loader reads them.
    ''' </summary>
    WaterCalc = TJ
End Enum
End Namespace

''' <summary>
''' Implicit values: TJ is 0, AZ is 1.
''' </summary>
Public Enum CalculationMode As Integer
    TJ
    AZ
    ' the kinds of summary that the installation report windows (034) and their filter windows name
    kd
    UnReportCalculation
    Detail
    ByElement
    chakan
    RangeCalculation
    FloorCalculation
    AllTypes
End Enum
