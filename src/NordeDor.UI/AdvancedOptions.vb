' Keeps a student table and rebuilds a user-id to display-name lookup each time the table is
' assigned; SelectedGroups is a plain list for callers to fill.
Imports System.Collections.Generic
Imports NordeDor.Common

Public Class AdvancedOptions
    Private m_dt As DataTable

    Private m_userDictionary As New Dictionary(Of String, String)

    Public SelectedGroups As New List(Of Integer)

    Public Property dtStudents() As DataTable
        Get
            Return m_dt
        End Get
        Set(ByVal value As DataTable)
            m_dt = value
            m_userDictionary.Clear()

            If Not m_dt Is Nothing Then
                For Each row As DataRow In m_dt.Rows
                    Try
                        ' Both names empty gives "None, None", otherwise lastname "Smith" and
                        ' firstname "Ann" give "Smith, Ann"; IIf evaluates the concatenation
                        ' either way.
                        m_userDictionary.Add(row("DuserID"), IIf(row("lastname").Equals(String.Empty) And row("firstname").Equals(String.Empty), "None, None", row("lastname").ToString + ", " + row("firstname").ToString))
                    Catch aex As ArgumentException
                        ' A repeated DuserID makes Add throw; that row is logged and skipped.
                        Log.WriteException(aex)
                    Catch ex As Exception
                        ' Any other error ends the loop, leaving only the rows added so far.
                        Log.WriteException(ex)
                        Return
                    End Try
                Next
            End If
        End Set
    End Property

    Public ReadOnly Property UserDictionary() As Dictionary(Of String, String)
        Get
            Return m_userDictionary
        End Get
    End Property
End Class
