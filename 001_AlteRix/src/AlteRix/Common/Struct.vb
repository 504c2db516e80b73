Imports System.IO

Namespace AlteRix.Common
    ''' <summary>
    ''' Holds the cached set of installed apps and reads it from and writes it to applist.dat in the
    ''' data folder.
    ''' </summary>
    Public Module Struct

#Region "Declarations"
        Public ReadOnly m_Queue As String
        Private ReadOnly m_backupFilePath As String

        Private m_appsThatWereChanged As HashSet(Of SmartyApp)

        Sub New()
            Consumers.RequestSingletonConsumer.SetPublisher()
            m_Queue = Descriptors.ServiceCollectionDescriptor.CountSingleton() & "\applist.dat"
            m_backupFilePath = Descriptors.ServiceCollectionDescriptor.CountSingleton() & "\applist_backup.dat"
        End Sub
#End Region

#Region "Properties"
        Public Function MapSpecification() As HashSet(Of SmartyApp)
            Return m_appsThatWereChanged
        End Function

        Public Sub EnableSpecification(value As HashSet(Of SmartyApp))
            m_appsThatWereChanged = value
        End Sub

        Public Sub ClearAll()
            If MapSpecification() IsNot Nothing Then
                MapSpecification().Clear()
            End If
            ' The old set is emptied before it is replaced, so any code still holding that set
            ' reference also sees it empty.
            EnableSpecification(New HashSet(Of SmartyApp))
        End Sub
#End Region

#Region "Methods"
        ''' <summary>
        ''' Saves the installed apps data to disk.
        ''' </summary>
        Public Sub SaveAppsToDataFile()
            Try
                If Not Directory.Exists(Descriptors.ServiceCollectionDescriptor.CountSingleton()) Then
                    Directory.CreateDirectory(Descriptors.ServiceCollectionDescriptor.CountSingleton())
                End If

                ' The old file is deleted first. If serializing then fails, no data file is left
                ' and the next load returns False.
                If File.Exists(m_Queue) Then
                    File.Delete(m_Queue)
                End If

                ' Null entries are removed so they are never written to the file.
                MapSpecification().RemoveWhere(Function(a) a Is Nothing)

                Producers.ObserverItem.SerializeObject(m_Queue, MapSpecification())
            Catch ex As Exception
                Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Loads the installed apps data from disk.
        ''' </summary>
        Public Function LoadAppsFromDataFile() As Boolean
            Try
                ' Starts from an empty set, so a missing or unreadable file leaves callers with no
                ' apps rather than the previous ones.
                EnableSpecification(New HashSet(Of SmartyApp))

                If Not File.Exists(m_Queue) Then
                    Return False
                End If

                Dim deserializedObject As Object = Nothing
                If (Not Producers.ObserverItem.DeSerializeObject(m_Queue, deserializedObject)) Then
                    Return False
                End If
                EnableSpecification(CType(deserializedObject, HashSet(Of SmartyApp)))

                MapSpecification().RemoveWhere(Function(a) a Is Nothing)

                ' Returns True only when at least one app was loaded; a file holding an empty set
                ' counts as a failed load.
                Return MapSpecification() IsNot Nothing AndAlso MapSpecification().Count > 0
            Catch ex As Exception
                Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try

            Return False
        End Function

        Public Sub DeleteDataFile()
            If Consumers.ListenerSingletonConsumer.PathExists(m_Queue) Then
                Consumers.ListenerSingletonConsumer.RemoveFile(m_Queue, Nothing)
            End If
        End Sub
#End Region

#Region "Functions"

        ''' <summary>
        ''' Null apps are ignored. The set is Nothing until ClearAll, EnableSpecification or a load
        ''' assigns it.
        ''' </summary>
        Friend Sub Add(newApp As SmartyApp)
            If newApp IsNot Nothing Then
                MapSpecification().Add(newApp)
            End If
        End Sub
#End Region
    End Module
End Namespace
