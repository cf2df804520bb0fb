/*
 * Returns an employee code with default warehouse and branch names as text.
 */
namespace Backend.API.v1.dto;
public class Employee_Response
{
    public string EmpCode { get; set; }
    public string DefaultWarehouseName { get; set; }
    public string DefaultBranchName { get; set; }
}
