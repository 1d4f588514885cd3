// Stand-in for NUnit 2's [ExpectedException(typeof(X))], which NUnit 3 no longer has: the test passes
// only when its method throws an exception of type X (or of a type derived from it).
using System;
using NUnit.Framework.Interfaces;
using NUnit.Framework.Internal;
using NUnit.Framework.Internal.Commands;

namespace NUnit.Framework
{
    [AttributeUsage(AttributeTargets.Method, AllowMultiple = false)]
    public class ExpectedExceptionAttribute : NUnitAttribute, IWrapTestMethod
    {
        private readonly Type expectedType;

        public ExpectedExceptionAttribute(Type exceptionType)
        {
            expectedType = exceptionType;
        }

        public TestCommand Wrap(TestCommand command)
        {
            return new ExpectedExceptionCommand(command, expectedType);
        }

        private class ExpectedExceptionCommand : DelegatingTestCommand
        {
            private readonly Type expectedType;

            public ExpectedExceptionCommand(TestCommand innerCommand, Type expectedType)
                : base(innerCommand)
            {
                this.expectedType = expectedType;
            }

            public override TestResult Execute(TestExecutionContext context)
            {
                Exception caught = null;
                try
                {
                    innerCommand.Execute(context);
                }
                catch (Exception e)
                {
                    caught = e;
                    while (caught is NUnitException && caught.InnerException != null)
                    {
                        caught = caught.InnerException;
                    }
                }

                if (caught == null)
                {
                    context.CurrentResult.SetResult(ResultState.Failure,
                        string.Format("Expected {0} but no exception was thrown", expectedType.Name));
                }
                else if (expectedType.IsInstanceOfType(caught))
                {
                    // Derived types pass here through IsInstanceOfType. NUnit 2's
                    // ExpectedException compares the thrown type's full name with the expected
                    // one, so there a derived exception fails the test.
                    context.CurrentResult.SetResult(ResultState.Success);
                }
                else
                {
                    context.CurrentResult.SetResult(ResultState.Failure,
                        string.Format("Expected {0} but {1} was thrown: {2}", expectedType.Name, caught.GetType().Name, caught.Message));
                }
                return context.CurrentResult;
            }
        }
    }
}
