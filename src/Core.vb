Namespace CylazaFx40.Sysatro.CAS.Core

    ''' <summary>
    ''' Reads the hospitals, the modules and the users' defaults from App_Data/AppData.xml, writes the
    ''' defaults back to it, and reads the licence file App_Data/License.xml.
    ''' </summary>
    Public Class DataStore
        ''' <summary>
        ''' Serialises writes from this application's threads only; Load takes no lock when it
        ''' reads.
        ''' </summary>
        Private Shared ReadOnly FileLock As New Object

        Private Shared Function DataPath(fileName As String) As String
            Return System.IO.Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data", fileName)
        End Function

        ''' <summary>
        ''' Reads the whole file on each call with no caching, so a change on disk shows on the next
        ''' call.
        ''' </summary>
        Private Shared Function Load() As XDocument
            Return XDocument.Load(DataPath("AppData.xml"))
        End Function

        Public Shared Function GetHospitals() As List(Of Hospital)
            ' An absent attribute gives Nothing for that property rather than an error.
            Return (From h In Load().Root.<Hospitals>.<Hospital>
                    Select New Hospital With {.Id = h.@Id, .Name = h.@Name, .Address = h.@Address}).ToList()
        End Function

        Public Shared Function GetModules() As List(Of AppModule)
            Return (From m In Load().Root.<Modules>.<Module>
                    Select New AppModule With {.Code = m.@Code, .Name = m.@Name, .Link = m.@Link}).ToList()
        End Function

        Public Shared Function GetUserDefault(userName As String) As UserDefault
            ' The first entry with that user name wins, and later duplicates are ignored.
            Dim saved As XElement = Load().Root.<UserDefaults>.<UserDefault>.FirstOrDefault(Function(d) d.@UserName = userName)
            ' With no saved entry only UserName is set, and HospitalId and ModuleCode stay
            ' Nothing.
            If saved Is Nothing Then Return New UserDefault With {.UserName = userName}
            Return New UserDefault With {.UserName = userName, .HospitalId = saved.@Hospital, .ModuleCode = saved.@Module}
        End Function

        Public Shared Sub SaveUserDefault(defaults As UserDefault)
            ' The lock covers load, change and save, so two saves in this process cannot overwrite
            ' each other's change.
            SyncLock FileLock
                Dim doc As XDocument = Load()
                Dim saved As XElement = doc.Root.<UserDefaults>.<UserDefault>.FirstOrDefault(Function(d) d.@UserName = defaults.UserName)
                If saved Is Nothing Then
                    saved = <UserDefault UserName=<%= defaults.UserName %>/>
                    ' First throws when the file has no UserDefaults element, and SaveDefault
                    ' turns that into the page's error message.
                    doc.Root.<UserDefaults>.First().Add(saved)
                End If
                ' Both attributes are written from the given values each time, which is why
                ' callers pass the full defaults they read.
                saved.@Hospital = defaults.HospitalId
                saved.@Module = defaults.ModuleCode
                doc.Save(DataPath("AppData.xml"))
            End SyncLock
        End Sub

        ''' <summary>The installed licence, or Nothing when no licence file is installed.</summary>
        Public Shared Function ReadLicense() As License
            ' Returns Nothing for a missing file, which AppSelector shows as empty labels.
            If Not System.IO.File.Exists(DataPath("License.xml")) Then Return Nothing
            Dim root As XElement = XDocument.Load(DataPath("License.xml")).Root
            ' A missing element gives Nothing for that field.
            Return New License With {.Info = root.<Info>.Value, .Company = root.<Company>.Value, .SerialNumber = root.<SerialNumber>.Value}
        End Function
    End Class

End Namespace
