' Marks the library for VB6Utils.ParseAssembly, which registers its event dispatchers and ProgId types.
<Assembly: VB6SupportLibrary()>
