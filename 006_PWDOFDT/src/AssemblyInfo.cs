using System.Reflection;

// Allgemeine Informationen über eine Assembly werden über die folgenden
// Attribute gesteuert. Ändern Sie diese Attributwerte, um die Informationen zu modifizieren,
// die mit einer Assembly verknüpft sind.

// Überprüfen Sie die Werte der Assemblyattribute

[assembly: AssemblyTitle("PWDO_FDT.DiagnosisScan")]
[assembly: AssemblyDescription("")]
[assembly: AssemblyTrademark("")]

//
// Versionsinformationen für eine Assembly bestehen aus folgenden vier Werten:
//
//      Hauptversion
//      Nebenversion 
//      Buildnummer
//      Revision
//

[assembly: AssemblyVersion(QuaneVel.PWVersion.CVERSION)]
[assembly: AssemblyFileVersion(QuaneVel.PWVersion.CVERSION)]

[assembly: AssemblyCompany(QuaneVel.PWVersion.CCOMPANY)]
[assembly: AssemblyProduct(QuaneVel.PWVersion.CPRODUCT)]
[assembly: AssemblyCopyright(QuaneVel.PWVersion.CCOPYRIGHT)]

[assembly: AssemblyConfiguration("")]
[assembly: AssemblyDefaultAlias("")]
[assembly: AssemblyDelaySign(false)]
[assembly: AssemblyFlags(0)]
[assembly: AssemblyKeyFile("")]
[assembly: AssemblyKeyName("")]
[assembly: AssemblyCulture("")]
