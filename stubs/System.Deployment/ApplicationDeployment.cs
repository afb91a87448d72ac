// Stand-in for System.Deployment.Application.ApplicationDeployment (ClickOnce): there is no ClickOnce under Mono,
// so a program is never network-deployed here, and CurrentDeployment throws as the framework's does then.
using System;

namespace System.Deployment.Application
{
    public class InvalidDeploymentException : SystemException
    {
        public InvalidDeploymentException(string message) : base(message) { }
    }

    public sealed class ApplicationDeployment
    {
        private ApplicationDeployment() { }

        public static bool IsNetworkDeployed => false;

        public static ApplicationDeployment CurrentDeployment =>
            throw new InvalidDeploymentException("Application identity is not set.");

        public bool IsFirstRun => false;

        public Version CurrentVersion => null;
    }
}
