''' <summary>
''' Module-level storage for a Boolean flag and an EnvDTE.DTE automation object. Both are exposed as
''' plain read/write properties, so all code in the project shares the same two values.
''' </summary>
Public Module clsSharedTest

    Private pTriggerAdd As Boolean
    Private pApplicationObject As EnvDTE.DTE

    Property TriggerAdd() As Boolean
        Get
            Return pTriggerAdd
        End Get
        Set(ByVal Value As Boolean)
            pTriggerAdd = Value
        End Set
    End Property

    Property ApplicationObject() As EnvDTE.DTE
        Get
            Return pApplicationObject
        End Get
        Set(ByVal Value As EnvDTE.DTE)
            pApplicationObject = Value
        End Set
    End Property


End Module
