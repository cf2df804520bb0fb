' AppCore's BasicDBData calls DataSchema.Utils, which stays Friend so that it does not clash
' with AppCore.Utils where both namespaces are imported.
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("AppCore")>
