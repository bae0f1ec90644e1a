' Stand-in for the ComponentOne print document library C1.C1PrintDocument (not available here): lets the
' preview and report stand-ins use the document's page drawing, which is not part of its public members.
Imports System.Runtime.CompilerServices

<Assembly: InternalsVisibleTo("C1.Win.C1PrintPreview")>
<Assembly: InternalsVisibleTo("C1.Win.C1Report")>
