' Turns a message identifier into localized text from the framework's string table. The enum
' overload maps the member to its key string, and the string overload looks that key up. The
' ResourceManager is built on the first lookup that finds the table and is shared by all later
' calls. When the core library carries no table, every call returns Nothing before the manager is
' touched.
Imports System.Resources

''' <summary>
''' Supplies exception message text from the framework's own mscorlib string resources, so
''' exceptions raised by the collections here carry the same wording as the framework's built-in
''' ones. Where the core library has no such resources, the message is Nothing and the
''' exception carries its type's default text.
''' </summary>
Public Class ExceptionHelper
    ''' <summary>
    ''' Each member's name is also its resource key. GetResourceName carries one Case per member, so
    ''' a new member needs a matching Case or it falls to the String.Empty branch.
    ''' </summary>
    Enum ExceptionResource
        Argument_ImplementIComparable
        Argument_InvalidType
        Argument_InvalidArgumentForComparison
        Argument_InvalidRegistryKeyPermissionCheck
        ArgumentOutOfRange_NeedNonNegNum
        Arg_ArrayPlusOffTooSmall
        Arg_NonZeroLowerBound
        Arg_RankMultiDimNotSupported
        Arg_RegKeyDelHive
        Arg_RegKeyStrLenBug
        Arg_RegSetStrArrNull
        Arg_RegSetMismatchedKind
        Arg_RegSubKeyAbsent
        Arg_RegSubKeyValueAbsent
        Argument_AddingDuplicate
        Serialization_InvalidOnDeser
        Serialization_MissingKeyValuePairs
        Serialization_NullKey
        Argument_InvalidArrayType
        NotSupported_KeyCollectionSet
        NotSupported_ValueCollectionSet
        ArgumentOutOfRange_SmallCapacity
        ArgumentOutOfRange_Index
        Argument_InvalidOffLen
        Argument_ItemNotExist
        ArgumentOutOfRange_Count
        ArgumentOutOfRange_InvalidThreshold
        ArgumentOutOfRange_ListInsert
        NotSupported_ReadOnlyCollection
        InvalidOperation_CannotRemoveFromStackOrQueue
        InvalidOperation_EmptyQueue
        InvalidOperation_EnumOpCantHappen
        InvalidOperation_EnumFailedVersion
        InvalidOperation_EmptyStack
        ArgumentOutOfRange_BiggerThanCollection
        InvalidOperation_EnumNotStarted
        InvalidOperation_EnumEnded
        NotSupported_SortedListNestedWrite
        InvalidOperation_NoValue
        InvalidOperation_RegRemoveSubKey
        Security_RegistryPermission
        UnauthorizedAccess_RegistryNoWrite
        ObjectDisposed_RegKeyClosed
        NotSupported_InComparableType
    End Enum
    ''' <summary>
    ''' Shared by all callers and built lazily. Creation is not locked, so simultaneous first calls
    ''' may each build one, and the last assignment is the one kept.
    ''' </summary>
    Shared ResourceManager As ResourceManager
    ''' <summary>
    ''' Returns the key spelled exactly as the member name, so ArgumentOutOfRange_Index gives
    ''' "ArgumentOutOfRange_Index". That spelling must match the table's key, because the lookup
    ''' finds strings by name.
    ''' </summary>
    Private Shared Function GetResourceName(ByVal resource As ExceptionResource) As String
        ' Every listed Case assigns a key, so Nothing never leaves this function.
        Dim resouceKey As String = Nothing
        Select Case resource
            Case ExceptionResource.Argument_ImplementIComparable
                resouceKey = "Argument_ImplementIComparable"
            Case ExceptionResource.Argument_InvalidType
                resouceKey = "Argument_InvalidType"
            Case ExceptionResource.Argument_InvalidArgumentForComparison
                resouceKey = "Argument_InvalidArgumentForComparison"
            Case ExceptionResource.Argument_InvalidRegistryKeyPermissionCheck
                resouceKey = "Argument_InvalidRegistryKeyPermissionCheck"
            Case ExceptionResource.ArgumentOutOfRange_NeedNonNegNum
                resouceKey = "ArgumentOutOfRange_NeedNonNegNum"
            Case ExceptionResource.Arg_ArrayPlusOffTooSmall
                resouceKey = "Arg_ArrayPlusOffTooSmall"
            Case ExceptionResource.Arg_NonZeroLowerBound
                resouceKey = "Arg_NonZeroLowerBound"
            Case ExceptionResource.Arg_RankMultiDimNotSupported
                resouceKey = "Arg_RankMultiDimNotSupported"
            Case ExceptionResource.Arg_RegKeyDelHive
                resouceKey = "Arg_RegKeyDelHive"
            Case ExceptionResource.Arg_RegKeyStrLenBug
                resouceKey = "Arg_RegKeyStrLenBug"
            Case ExceptionResource.Arg_RegSetStrArrNull
                resouceKey = "Arg_RegSetStrArrNull"
            Case ExceptionResource.Arg_RegSetMismatchedKind
                resouceKey = "Arg_RegSetMismatchedKind"
            Case ExceptionResource.Arg_RegSubKeyAbsent
                resouceKey = "Arg_RegSubKeyAbsent"
            Case ExceptionResource.Arg_RegSubKeyValueAbsent
                resouceKey = "Arg_RegSubKeyValueAbsent"
            Case ExceptionResource.Argument_AddingDuplicate
                resouceKey = "Argument_AddingDuplicate"
            Case ExceptionResource.Serialization_InvalidOnDeser
                resouceKey = "Serialization_InvalidOnDeser"
            Case ExceptionResource.Serialization_MissingKeyValuePairs
                resouceKey = "Serialization_MissingKeyValuePairs"
            Case ExceptionResource.Serialization_NullKey
                resouceKey = "Serialization_NullKey"
            Case ExceptionResource.Argument_InvalidArrayType
                resouceKey = "Argument_InvalidArrayType"
            Case ExceptionResource.NotSupported_KeyCollectionSet
                resouceKey = "NotSupported_KeyCollectionSet"
            Case ExceptionResource.NotSupported_ValueCollectionSet
                resouceKey = "NotSupported_ValueCollectionSet"
            Case ExceptionResource.ArgumentOutOfRange_SmallCapacity
                resouceKey = "ArgumentOutOfRange_SmallCapacity"
            Case ExceptionResource.ArgumentOutOfRange_Index
                resouceKey = "ArgumentOutOfRange_Index"
            Case ExceptionResource.Argument_InvalidOffLen
                resouceKey = "Argument_InvalidOffLen"
            Case ExceptionResource.Argument_ItemNotExist
                resouceKey = "Argument_ItemNotExist"
            Case ExceptionResource.ArgumentOutOfRange_Count
                resouceKey = "ArgumentOutOfRange_Count"
            Case ExceptionResource.ArgumentOutOfRange_InvalidThreshold
                resouceKey = "ArgumentOutOfRange_InvalidThreshold"
            Case ExceptionResource.ArgumentOutOfRange_ListInsert
                resouceKey = "ArgumentOutOfRange_ListInsert"
            Case ExceptionResource.NotSupported_ReadOnlyCollection
                resouceKey = "NotSupported_ReadOnlyCollection"
            Case ExceptionResource.InvalidOperation_CannotRemoveFromStackOrQueue
                resouceKey = "InvalidOperation_CannotRemoveFromStackOrQueue"
            Case ExceptionResource.InvalidOperation_EmptyQueue
                resouceKey = "InvalidOperation_EmptyQueue"
            Case ExceptionResource.InvalidOperation_EnumOpCantHappen
                resouceKey = "InvalidOperation_EnumOpCantHappen"
            Case ExceptionResource.InvalidOperation_EnumFailedVersion
                resouceKey = "InvalidOperation_EnumFailedVersion"
            Case ExceptionResource.InvalidOperation_EmptyStack
                resouceKey = "InvalidOperation_EmptyStack"
            Case ExceptionResource.ArgumentOutOfRange_BiggerThanCollection
                resouceKey = "ArgumentOutOfRange_BiggerThanCollection"
            Case ExceptionResource.InvalidOperation_EnumNotStarted
                resouceKey = "InvalidOperation_EnumNotStarted"
            Case ExceptionResource.InvalidOperation_EnumEnded
                resouceKey = "InvalidOperation_EnumEnded"
            Case ExceptionResource.NotSupported_SortedListNestedWrite
                resouceKey = "NotSupported_SortedListNestedWrite"
            Case ExceptionResource.InvalidOperation_NoValue
                resouceKey = "InvalidOperation_NoValue"
            Case ExceptionResource.InvalidOperation_RegRemoveSubKey
                resouceKey = "InvalidOperation_RegRemoveSubKey"
            Case ExceptionResource.Security_RegistryPermission
                resouceKey = "Security_RegistryPermission"
            Case ExceptionResource.UnauthorizedAccess_RegistryNoWrite
                resouceKey = "UnauthorizedAccess_RegistryNoWrite"
            Case ExceptionResource.ObjectDisposed_RegKeyClosed
                resouceKey = "ObjectDisposed_RegKeyClosed"
            Case ExceptionResource.NotSupported_InComparableType
                resouceKey = "NotSupported_InComparableType"
            ' Reached only by a value outside the listed members, such as an integer cast to the
            ' enum. The empty key then goes to the string overload like any other.
            Case Else
                Return String.Empty
        End Select
        Return resouceKey
    End Function
    ''' <summary>
    ''' The key chosen by GetResourceName flows into the string overload, so both paths share the
    ''' table check and the cached manager.
    ''' </summary>
    Public Overloads Shared Function GetExceptionMessage(ByVal resource As ExceptionResource) As String
        Return GetExceptionMessage(GetResourceName(resource))
    End Function
    ''' <summary>
    ''' Accepts any key in the table, not only the enumerated ones. The table check runs on every
    ''' call, before the cache test, so it still applies after the manager exists.
    ''' </summary>
    Public Overloads Shared Function GetExceptionMessage(ByVal resouce_string As String) As String
        ' GetType(ResourceManager).Assembly is the assembly holding the core framework types,
        ' and "mscorlib" is the base name of its string table. Where that assembly holds no such
        ' table (Mono), a lookup would end the process, so no message comes back.
        If GetType(ResourceManager).Assembly.GetManifestResourceInfo("mscorlib.resources") Is Nothing Then Return Nothing
        If ResourceManager Is Nothing Then
            ' Binds the base name to the core assembly, so strings resolve from that assembly and
            ' any satellite resources for the current UI culture.
            ResourceManager = New ResourceManager("mscorlib", GetType(ResourceManager).Assembly)
        End If

        ' GetString uses the current UI culture and returns Nothing when the key is absent, so an
        ' unknown key gives the same result as a missing table.
        Return ResourceManager.GetString(resouce_string)
    End Function
End Class
