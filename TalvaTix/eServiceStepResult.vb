''' <summary>
''' How a service step ended. Fail is zero, so a result made from False, and QSService's
''' "Result = False" test, both mean Fail. InProcess is only reported while a step runs.
''' </summary>
Public Enum eServiceStepResult
    Fail = 0
    Success = 1
    FailWithContinue = 2
    Skip = 3
    InProcess = 4
End Enum
