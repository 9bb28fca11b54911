Imports System
Imports BaseClasses.Data
Imports CMSPro.Data

Namespace Business
    ''' <summary>
    ''' The Vw Multi Page Lookup Record.
    ''' </summary>
    <Serializable()> _
    Public Class VwMultiPageLookupRecord
         Inherits BaseVwMultiPageLookupRecord
        
        
        ''' <summary>
        ''' Adds no members of its own. All fields and behaviour come from
        ''' BaseVwMultiPageLookupRecord.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
        
    End Class
    
End Namespace
