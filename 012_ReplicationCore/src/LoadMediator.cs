/*
 * Base hooks for table loading: by default every row is inserted and every column value passes
 * through unchanged, and subclasses override either hook.
 */
using ReplicationCore;

using static ReplicationCore.ReplicationLoader;

namespace ReplicationCore
{
  public abstract class LoadMediator
  {
    public virtual bool ShouldInsert(TableSource Source, RLRow item)
    {
      return true;
    }

    public virtual object ValueResolve(TableSource Source, RLRow item, object val, string colname)
    {
      return val;
    }
  }
}
