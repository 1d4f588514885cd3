// Stand-in for NUnit 2's NUnit.Mocks.DynamicMock, which NUnit 3 no longer has: a mock of an interface
// whose calls are checked against the expectations set up by the test (method name, then the arguments
// if any were given, in the order they were set up per method). A strict mock fails on a call that was
// not expected; Verify fails when an expected call did not come or a call failed its check.
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using NUnit.Framework;

namespace NUnit.Mocks
{
    public class DynamicMock
    {
        private class Expectation
        {
            public object[] Args;
            public object ReturnValue;
            public Exception Exception;
        }

        private readonly Type type;
        private readonly Dictionary<string, Queue<Expectation>> expectations = new Dictionary<string, Queue<Expectation>>();
        private readonly HashSet<string> forbidden = new HashSet<string>();
        private readonly List<string> failures = new List<string>();
        private object instance;

        public DynamicMock(Type type)
        {
            this.type = type;
        }

        public bool Strict { get; set; }

        public object MockInstance
        {
            get
            {
                if (instance == null)
                {
                    instance = new MockProxy(type, this).GetTransparentProxy();
                }
                return instance;
            }
        }

        public void ExpectAndReturn(string methodName, object returnValue, params object[] args)
        {
            Add(methodName, new Expectation { Args = args, ReturnValue = returnValue });
        }

        public void ExpectAndThrow(string methodName, Exception exception, params object[] args)
        {
            Add(methodName, new Expectation { Args = args, Exception = exception });
        }

        public void ExpectNoCall(string methodName)
        {
            forbidden.Add(methodName);
        }

        public void Verify()
        {
            foreach (KeyValuePair<string, Queue<Expectation>> pair in expectations)
            {
                if (pair.Value.Count > 0)
                {
                    failures.Add(string.Format("{0}.{1} was expected {2} more time(s)", type.Name, pair.Key, pair.Value.Count));
                }
            }
            if (failures.Count > 0)
            {
                Assert.Fail(string.Join("; ", failures.ToArray()));
            }
        }

        private void Add(string methodName, Expectation expectation)
        {
            Queue<Expectation> queue;
            if (!expectations.TryGetValue(methodName, out queue))
            {
                queue = new Queue<Expectation>();
                expectations[methodName] = queue;
            }
            queue.Enqueue(expectation);
        }

        private object Call(MethodInfo method, object[] args)
        {
            string name = method.Name;
            if (forbidden.Contains(name))
            {
                Fail(string.Format("{0}.{1} was called but no call was expected", type.Name, name));
            }

            Queue<Expectation> queue;
            if (!expectations.TryGetValue(name, out queue) || queue.Count == 0)
            {
                if (Strict)
                {
                    Fail(string.Format("Unexpected call to {0}.{1}", type.Name, name));
                }
                return DefaultOf(method.ReturnType);
            }

            Expectation expectation = queue.Dequeue();
            if (expectation.Args != null && expectation.Args.Length > 0)
            {
                for (int i = 0; i < expectation.Args.Length; i++)
                {
                    object actual = i < args.Length ? args[i] : null;
                    if (!Is.EqualTo(expectation.Args[i]).ApplyTo(actual).IsSuccess)
                    {
                        Fail(string.Format("{0}.{1} argument {2}: expected <{3}> but was <{4}>", type.Name, name, i, expectation.Args[i], actual));
                    }
                }
            }
            if (expectation.Exception != null)
            {
                throw expectation.Exception;
            }
            return expectation.ReturnValue ?? DefaultOf(method.ReturnType);
        }

        private void Fail(string message)
        {
            failures.Add(message);
            throw new AssertionException(message);
        }

        private static object DefaultOf(Type t)
        {
            return (t.IsValueType && t != typeof(void)) ? Activator.CreateInstance(t) : null;
        }

        private class MockProxy : RealProxy
        {
            private readonly DynamicMock mock;

            public MockProxy(Type type, DynamicMock mock) : base(type)
            {
                this.mock = mock;
            }

            public override IMessage Invoke(IMessage msg)
            {
                IMethodCallMessage call = (IMethodCallMessage)msg;
                try
                {
                    object result = mock.Call((MethodInfo)call.MethodBase, call.Args);
                    return new ReturnMessage(result, null, 0, call.LogicalCallContext, call);
                }
                catch (Exception e)
                {
                    return new ReturnMessage(e, call);
                }
            }
        }
    }
}
