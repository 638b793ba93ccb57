using System;
using HIT.Contract;
using HIT.Services;
using Moq;
using SellaVia.Common;
using SellaVia.Services;
using SellaVia.TestWriter.Contracts;
using Xunit;

namespace HIT.Tests.Core
{
    /// <summary>
    /// Listed first in the tests' Services config: a service that fails to finish loading, as 041's
    /// PartCommunity does without WPF.
    /// </summary>
    public class FailingPartCommunityFactory : IServiceFactory
    {
        public IService CreateService() => new FailingPartCommunity();

        private class FailingPartCommunity : IPartCommunityService, IService, IDelayLoadService
        {
            public string Name => GetType().Name;
            public void Show() { }
            public void OnContainerLoadFinished(IServiceProvider container) => throw new System.IO.FileNotFoundException("PresentationFramework");
        }
    }

    [Collection("ViewControllerModel")]
    public class ServiceLoadTests
    {
        [Fact]
        public void AServiceThatFailsToFinishLoadingIsSkippedAndTheOthersFinish()
        {
            // 044's test writer, listed after the failing service, hooks the calculation when it finishes loading.
            var writer = ApplicationServices.getSingletonService<ITestWriterService>();
            var raised = false;
            EventHandler handler = (s, e) => raised = true;
            writer.WriteTest += handler;
            try
            {
                Mock.Get(ApplicationServices.getSingletonService<ICalculation>()).Raise(c => c.Calculated += null, EventArgs.Empty);
            }
            finally
            {
                writer.WriteTest -= handler;
            }
            Assert.True(raised);
            Assert.NotNull(ApplicationServices.getSingletonService<IPartCommunityService>());
        }
    }
}
