' HITGlobal.Version ("HIT Version 1.0") and 042's printed pages read the entry assembly's description.
<Assembly: System.Reflection.AssemblyDescription("1.0")>
' The neutral resources are written in English; the splash screen's language list offers this culture.
<Assembly: System.Resources.NeutralResourcesLanguage("en-GB")>
