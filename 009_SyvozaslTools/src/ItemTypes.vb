'''
''' Type of object in object array
'''

Public Enum ItemTypes
    ''' <summary>
    ''' Zero is unused, so a default-initialised entry has no type.
    ''' </summary>
    unused = 0
    tstring = 1
    tint = 2
    tlong = 3
    tmoney = 4
    tmoneyCent = 5
    tdict = 6
    tdec = 7
    ' Other names used by callers for the same types.
    Text = tstring
    nonNullCharString = tstring
    Numeric = tint
    positiveDecInt = tint
End Enum
