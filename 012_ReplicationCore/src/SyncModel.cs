/*
 * Plain records for a database, a numbered server with a nickname, and a SyncInfo pairing one
 * server with one database, which starts non-null.
 */
namespace ReplicationCore
{
public class Database
{
     public string DatabaseID {get;set;}
     public string Name {get;set;}          
}

public class NexusServer
{
    public int ServerNo {get;set;}
    public string NickName {get;set;}  
}

public class SyncInfo
{
    public NexusServer Server {get;set;}
    public Database Databases { get; set; } = new Database();
}
}
