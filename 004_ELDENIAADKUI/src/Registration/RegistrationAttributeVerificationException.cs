/*
 * Exception subclass that only passes its message to the base Exception constructor.
 */
using System;

namespace ELDENIA.ADK.UI.Registration
{
    public class RegistrationAttributeVerificationException : Exception
    {
        public RegistrationAttributeVerificationException(string message)
            : base(message)
        { }
    }
}
