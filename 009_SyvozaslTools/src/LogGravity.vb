'''
''' Log importance
'''

Public Enum LogGravity
    ''' <summary>
    ''' Values are not contiguous: Failure is -1, Warning 0, and 2 and 3 are unused.
    ''' </summary>
    Success = 1
    Failure = -1
    Warning = 0
    Info = 4
    Debug = 5
    Exception = 6
End Enum
