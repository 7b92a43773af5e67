' Holds a named set of S7 blocks with its connection settings and date, and tracks whether the
' block list changed. Adding or removing blocks, or assigning a new list, sets the dirty flag;
' friend code clears it with ResetIsDirty. Two event-argument classes carry one block, plus the
' exception for a failure.
Imports System.Collections.ObjectModel
Imports DotNetSiemensPLCToolBoxLibrary.Communication
Imports DotNetSiemensPLCToolBoxLibrary.Projectfiles
Imports SeldaRio.Commons

Public Class S7BackupSet
    Public Property Name As String = ""
    Public Property Comment As String = ""
    Public Property ConnectionSettings As PLCConnectionConfiguration = New PLCConnectionConfiguration
    Public Property BackupDate As Date = Nothing
    ''' <summary>
    ''' Only the backing field _IsDirty changes this flag.
    ''' </summary>
    Public ReadOnly Property IsDirty As Boolean
    Private _Blocks As ObservableCollection(Of S7Data) = New ObservableCollection(Of S7Data)
    Public Property Blocks As IList(Of S7Data)
        Get
            Return _Blocks
        End Get
        Set(value As IList(Of S7Data))
            If value Is Nothing Then Throw New ArgumentNullException(NameOf(Blocks))
            ' Unhook the old collection so its later edits no longer mark this set dirty.
            RemoveHandler _Blocks.CollectionChanged, AddressOf BlocksChanged
            ' Copies the items, so later changes to the caller's list are not tracked.
            _Blocks = New ObservableCollection(Of S7Data)(value)
            AddHandler _Blocks.CollectionChanged, AddressOf BlocksChanged
            _IsDirty = True
        End Set
    End Property

    Public Sub BlocksChanged(sender As Object, e As EventArgs)
        _IsDirty = True
    End Sub

    Public Sub New()
        ' Hooks the initial collection, since the field initializer attaches no handler.
        AddHandler _Blocks.CollectionChanged, AddressOf BlocksChanged
    End Sub

    Friend Sub ResetIsDirty()
        _IsDirty = False
    End Sub

End Class

Public Class S7DataEventArgs
    Inherits EventArgs

    Public ReadOnly Property S7Data As S7Data
    Public Sub New(S7Data As S7Data)
        Me._S7Data = S7Data
    End Sub
End Class

Public Class S7DataFailedEventArgs
    Inherits S7DataEventArgs

    Public ReadOnly Property Exception As Exception

    Public Sub New(S7data As S7Data, ex As Exception)
        MyBase.New(S7data)
        Me._Exception = ex
    End Sub
End Class
