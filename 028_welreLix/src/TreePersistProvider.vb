''' <summary>
''' Keeps a tree as XML in its own Chilkat.Xml document for the ITreePersistProvider role and stores
''' the base and connection strings it is given. SetCurrentXml loads XML text into that document,
''' GetXml returns it, and private helpers read it from or write it to a file. Exceptions raised by
''' the library in those calls are caught and recorded in ErrorFound and Status instead of
''' propagating. Init, Load, LoadByName, Save and SetCurrentXml are Overridable.
''' </summary>
Public Class TreePersistProvider
	Implements ITreePersistProvider, IGetStatus

       ''' <summary>
       ''' Set on any caught failure and never cleared, so it stays True through later successful
       ''' calls.
       ''' </summary>
       Private _ErrorFound As Boolean
       ''' <summary>
       ''' Holds the exception text of the most recent caught failure.
       ''' </summary>
       Private _Status As String = ""

       ''' <summary>
       ''' Shared by SetCurrentXml, GetXml, LoadFromFile and SaveToFile; each load replaces its
       ''' whole content.
       ''' </summary>
       Private poXml As New Chilkat.Xml 'Debo terminar en un documento
       Private pBase As String = ""
       Private pCnn As String = ""

       Public Overridable Function Init(Optional ByVal sBase As String = "", _
                                        Optional ByVal sCnn As String = "", _
                                        Optional ByVal sFilePath As String = "") As Boolean Implements ITreePersistProvider.Init

           Init = True
           ' Values are only stored here; nothing is opened or checked.
           pBase = sBase
           pCnn = sCnn

       End Function

       Public Overridable Function Load(ByVal TreeId As Long, Optional ByVal sCnn As String = "", Optional ByVal sFilePath As String = "") As Boolean Implements ITreePersistProvider.Load
           Load = True

       End Function
       Public Overridable Function LoadByName(ByVal sTreeName As String, Optional ByVal sCnn As String = "", Optional ByVal sFilePath As String = "") As Boolean Implements ITreePersistProvider.LoadByName
           LoadByName = True

       End Function
       Public Overridable Function Save(Optional ByVal sCnn As String = "", Optional ByVal sFilePath As String = "") As Boolean Implements ITreePersistProvider.Save
           Save = True

       End Function

       Public Overridable Function SetCurrentXml(ByVal sXml As String) As Boolean Implements ITreePersistProvider.SetCurrentXml
           SetCurrentXml = True
           Try
               ' LoadXml's own False for malformed XML is passed through, while a thrown exception
               ' also sets the error state.
               SetCurrentXml = poXml.LoadXml(sXml)

           Catch ex As Exception
               SetCurrentXml = False
               _ErrorFound = True
               _Status = ex.ToString
           End Try
       End Function
       Public Function GetXml() As String Implements ITreePersistProvider.GetXml
           'siempre es igual al setcurrentXml
           GetXml = ""
           GetXml = poXml.GetXml 'no importa la cantidad de nodos
       End Function

       Private Function LoadFromDataBase(ByVal TreeId As Long) As Boolean
           LoadFromDataBase = True

       End Function
       Private Function LoadFromDataBase(Optional ByVal sTreeName As String = "") As Boolean
           LoadFromDataBase = True
       End Function
       Private Function LoadFromFile(ByVal sFilePath As String) As Boolean
           LoadFromFile = True
           Try
               ' Reads the file straight into the shared document, replacing what SetCurrentXml
               ' put there.
               LoadFromFile = poXml.LoadXmlFile(sFilePath)

           Catch ex As Exception
               LoadFromFile = False
               _ErrorFound = True
               _Status = ex.ToString
           End Try
       End Function
       Private Function SaveToFile(ByVal sFilePath As String) As Boolean
           SaveToFile = True
           Try
               ' Writes the shared document, so the file gets whatever SetCurrentXml or
               ' LoadFromFile last loaded.
               SaveToFile = poXml.SaveXml(sFilePath)

           Catch ex As Exception
               SaveToFile = False
               _ErrorFound = True
               _Status = ex.ToString
           End Try
       End Function

       Public ReadOnly Property ErrorFound As Boolean Implements IGetStatus.ErrorFound
           Get
               Return (_ErrorFound)
           End Get
       End Property
       Public ReadOnly Property Status As String Implements IGetStatus.Status
           Get
               Return (_Status)
           End Get
       End Property

   End Class
