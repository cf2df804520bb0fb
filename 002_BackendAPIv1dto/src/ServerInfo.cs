using System.Collections.Generic;

namespace Backend.API.v1.dto;

/// <summary>
/// The server and its databases, as the mobile app's server-info route returns them.
/// </summary>
public class ServerInfo
{
    public int MayorVersion { get; set; }
    public string ServerUID { get; set; }
    public string Name { get; set; }
    public string URL { get; set; }
    public string IP { get; set; }
    public string Version { get; set; }
    public List<Database> Databases { get; set; } = new List<Database>();
}

public class Database
{
    public string DatabaseID { get; set; }
    public string Name { get; set; }
}
