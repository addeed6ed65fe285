''' <summary>
''' Holds one undo or redo record: a collection of components, a KC_Types kind, and a property name
''' and value kept as plain strings with no checks.
''' </summary>
Public Class UndoRedoItem
    Private m_strPropertyName As String
    Private m_strPropertyValue As String

    ''' <summary>
    ''' Created with the item, so Components starts out empty rather than Nothing.
    ''' </summary>
    Private m_colComponents As New Collection
    Private m_UndoType As KC_Types
    Public Property Components As Collection
        Get
            Return m_colComponents
        End Get
        Set(value As Collection)
            ' Replaces the collection outright, so assigning Nothing here makes Components return
            ' Nothing.
            m_colComponents = value
        End Set
    End Property
    Public Property UndoType As KC_Types
        Get
            Return m_UndoType
        End Get
        Set(value As KC_Types)
            m_UndoType = value
        End Set
    End Property
    Public Property strPropertyName As String
        Get
            Return m_strPropertyName
        End Get
        Set(value As String)
            m_strPropertyName = value
        End Set
    End Property
    Public Property strPropertyValue As String
        Get
            Return m_strPropertyValue
        End Get
        Set(value As String)
            m_strPropertyValue = value
        End Set
    End Property

End Class
