''' <summary>
''' How the trial is counted. The name is shown to the user ("5 days remaining"), so each value is
''' named as its unit. Days is first, so the type's default is a days trial.
''' </summary>
Public Enum enumRegisterType
    Days = 0
    Uses = 1
End Enum
