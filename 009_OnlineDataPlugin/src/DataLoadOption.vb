''' <summary>
''' This Enumeration may be flawed.
''' </summary>
Public Enum DataLoadOption
    ''' <summary>
    ''' A faster load. Specifying a generic resolution with no processing
    ''' </summary>
    OptimalView = 0

    ''' <summary>
    ''' A slower load. Loads all layers in a seamless service, and the attributes inside
    ''' </summary>
    OptimalProcessWithAttribs = 1

    ''' <summary>
    ''' A slower load option. Specifies a specific resolution that is processed in the background
    ''' </summary>
    OptimalProcessNoAttribs = 2

    ''' <summary>
    ''' This may need to be considered for feature data
    ''' </summary>
    LocalCopy = 3
End Enum
