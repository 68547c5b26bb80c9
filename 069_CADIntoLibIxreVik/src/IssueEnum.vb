''' <summary>
''' The problems a conversion hands to the check list (InspectClass.ErrList), written from their uses:
''' the conversions add them, InspectForm filters and names them (GetErrDic). Succes marks a component
''' converted without a problem.
''' </summary>
Public Enum IssueEnum
    Succes
    NameErr
    NonNameErr
    NonLineErr
    SizeErr
    HeightErr
    NotChangeErr
    NonOnHostErr
    GreaterAreaErr
    LessAreaErr
    GreaterPeriErr
    LessPeriErr
End Enum
