Option Strict On

Public Class InspectorWrapperCollection
    Inherits System.Collections.DictionaryBase
    ' Implementing a Hashtable-like Dictionary.
    ' Note that Add and the Item array accept a String Key and 
    ' an Object value.

    Public Sub Add(ByVal myWrap As InspectorWrapper, ByVal myKey As String)
        ' A duplicate key throws ArgumentException; the setter replaces instead.
        Dictionary.Add(myKey, myWrap)
    End Sub

    ' Type-specific version of this.Dictionary.Item():
    Default Public Property item(ByVal theKey As String) As InspectorWrapper
        Get
            ' A missing key yields Nothing rather than an exception.
            Return CType(Dictionary(theKey), InspectorWrapper)
        End Get
        Set(ByVal Value As InspectorWrapper)
            ' Adds the key when absent, otherwise replaces its wrapper.
            Dictionary(theKey) = Value
        End Set
    End Property

    ' Returns the stored wrappers.
    Public ReadOnly Property Values() As System.Collections.ICollection
        Get
            Return Dictionary.Values
        End Get
    End Property

    Public Sub Remove(ByVal theKey As String)
        ' An absent key is ignored.
        Dictionary.Remove(theKey)
    End Sub
End Class
