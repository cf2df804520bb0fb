/*
 * Pairs a free-text error description with a short-typed error number.
 */
namespace Backend.API.v1.dto;

public class AppErrorResponse
{
    public string Description { get; set; }
    public short ErrorNumber { get; set; }
}
