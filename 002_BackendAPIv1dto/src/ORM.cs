// Backend.ORM: seven Employee DTOs import this namespace; no type of it is used, and no part of the tree declares it.
namespace Backend.ORM
{
}
