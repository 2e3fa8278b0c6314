' Opens a .config file kept under the common application data folder, in a vendor subfolder and
' then one named for the product. The result is shared through the read-only Configuration
' property.
Imports System.Configuration
Imports System.IO

Public Class AppConfiguration

  Private Shared F_Configuration As System.Configuration.Configuration
  ''' <summary>
  ''' Retorna as configurações do aplicativo no arquivo salvo na pasta de dados comuns dos aplicativos (CommonApplicationData)
  ''' </summary>
  Public Shared ReadOnly Property Configuration() As System.Configuration.Configuration
          Get
              Return F_Configuration
          End Get
  End Property
  ''' <summary>
  ''' Runs once before the class is first used, so every caller reads the same Configuration object.
  ''' </summary>
  Shared Sub New()
      Dim FolderPath As String
      Dim FilePath As String
      FolderPath = PathUtils.GetSubFolder(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Pelmelix Solutions", My.Application.Info.ProductName)
      FilePath = Path.Combine(FolderPath, My.Application.Info.ProductName & ".config")
      Dim ConfigFileMap As New ExeConfigurationFileMap With {.ExeConfigFilename = FilePath}
      F_Configuration = ConfigurationManager.OpenMappedExeConfiguration(ConfigFileMap, ConfigurationUserLevel.None)
  End Sub
End Class
