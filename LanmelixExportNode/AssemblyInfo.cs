using System.Reflection;
using System.Runtime.InteropServices;
[assembly: AssemblyTrademarkAttribute("")]
[assembly: ComVisibleAttribute(false)]
[assembly: AssemblyCopyrightAttribute("Copyright © TORVIRIO,LLC")]
[assembly: AssemblyDescriptionAttribute("LANMELIX EXPORT WEB SERVICE NODE")]
[assembly: AssemblyProductAttribute("LanmelixExportNode")]
[assembly: GuidAttribute("ce2fc2ab-e20b-4b50-9c94-9d1a4e3c3b11")]
[assembly: AssemblyCompanyAttribute("TORVIRIO,LLC")]
[assembly: AssemblyTitleAttribute("LanmelixExportNode")]

[assembly: AssemblyFileVersionAttribute("4.92.1.0")]
