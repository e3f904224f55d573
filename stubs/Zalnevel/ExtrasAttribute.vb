''' <summary>
''' Stands in for the host program's (Zalnevel's) class library, which can't be had here: only the
''' event-log values that the Extra writes.
''' </summary>
Public NotInheritable Class ExtrasAttribute

    Public Enum EventTypeEnum As Integer
        Info = 1
    End Enum

    ''' <summary>
    ''' The host's components are numbered 1 to 75; this is the generic one.
    ''' </summary>
    Public Enum ProCOMPLIANCEComponentEnum As Integer
        GenericProCOMPLIANCE = 1
    End Enum

End Class
