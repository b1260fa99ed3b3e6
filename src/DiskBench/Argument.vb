#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

Namespace DiskBench
''' <summary>
''' Holds one name and value pair; Dirty marks a change made after construction.
''' </summary>
Friend Class Argument

#Region "Private Members"

    '/// <summary>Member variable for the Dirty property.</summary>
    Private m_blnDirty As Boolean
    '/// <summary>Member variable for the ArgumentName property.</summary>
    Private m_strArgumentName As String
    '/// <summary>Member variable for the ArgumentValue property.</summary>
    Private m_strArgumentValue As String

#End Region

#Region "Public Properties"

    '/// <summary>Gets or sets the Dirty property.</summary>
    Public Property Dirty() As Boolean
        Get
            Return m_blnDirty
        End Get
        Set(ByVal Value As Boolean)
            m_blnDirty = Value
        End Set
    End Property

    '/// <summary>Gets or sets the ArgumentName property.</summary>
    Public Property ArgumentName() As String
        Get
            Return m_strArgumentName
        End Get
        Set(ByVal Value As String)
            ' Names are kept upper case, so names that differ only in case compare equal.
            m_strArgumentName = UCase(Value)
            Dirty = True
        End Set
    End Property

    '/// <summary>Gets or sets the ArgumentValue property.</summary>
    Public Property ArgumentValue() As String
        Get
            Return m_strArgumentValue
        End Get
        Set(ByVal Value As String)
            m_strArgumentValue = Value
            Dirty = True
        End Set
    End Property

#End Region

#Region "Public Methods"

    '/// <summary>Constructor</summary>
    Public Sub New(ByVal p_strArgumentName As String, ByVal p_strArgumentValue As String)
        ' The constructor leaves Dirty False; only the property setters set it, even when the
        ' value is unchanged.
        m_strArgumentName = UCase(p_strArgumentName)
        m_strArgumentValue = p_strArgumentValue
    End Sub

#End Region

End Class
End Namespace
