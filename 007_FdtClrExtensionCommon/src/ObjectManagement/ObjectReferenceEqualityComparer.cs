using System.Collections.Generic;
using Fdt.ClrExtension.Common.Messages;

namespace Fdt.ClrExtension.Common.ObjectManagement
{
    /// <summary>
    /// Object references are equal when their ids are: a reference that travelled to the other side
    /// and back is a new instance of the same reference.
    /// </summary>
    internal class ObjectReferenceEqualityComparer : IEqualityComparer<ObjectReference>
    {
        public bool Equals(ObjectReference x, ObjectReference y)
        {
            if (ReferenceEquals(x, y))
            {
                return true;
            }

            if (x == null || y == null)
            {
                return false;
            }

            return x.Id == y.Id;
        }

        public int GetHashCode(ObjectReference obj)
        {
            return obj.Id.GetHashCode();
        }
    }
}
