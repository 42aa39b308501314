using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;

namespace SOLRIREL.UpdateManager.Tests
{
    /// <summary>
    /// Stand-in for an interface that the frame hands to the kernel (the UI kernel clsPWPO and its
    /// system information): answers the getters named in its list, every other member with the
    /// default value of its type.
    /// </summary>
    internal class clsInterfaceStandIn : RealProxy
    {
        private readonly Dictionary<string, object> m_Values;

        private clsInterfaceStandIn(Type type, Dictionary<string, object> values) : base(type)
        {
            m_Values = values;
        }

        internal static T Create<T>(Dictionary<string, object> values)
        {
            return (T)new clsInterfaceStandIn(typeof(T), values).GetTransparentProxy();
        }

        public override IMessage Invoke(IMessage msg)
        {
            IMethodCallMessage call = (IMethodCallMessage)msg;
            Type rettype = ((MethodInfo)call.MethodBase).ReturnType;
            object ret;
            if (!m_Values.TryGetValue(call.MethodName.Replace("get_", ""), out ret) && rettype.IsValueType && rettype != typeof(void))
            {
                ret = Activator.CreateInstance(rettype);
            }
            return new ReturnMessage(ret, null, 0, call.LogicalCallContext, call);
        }
    }
}
