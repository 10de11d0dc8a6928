Namespace TARP
Partial Friend Class tarpTable_Properties
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    Private Shared m_vb6FormDefInstance As tarpTable_Properties
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As tarpTable_Properties
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New tarpTable_Properties(New tarpSession.tarpTableCollection.tarpTable)
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

End Class
End Namespace
