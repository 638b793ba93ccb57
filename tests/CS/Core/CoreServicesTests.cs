/*
 * Tests the process-wide Setting store, the XML handlers that build service containers,
 * ExceptionInfo's report file and ThrowIfNull. The Setting tests load a fresh temp file, change
 * thread cultures, and restore the cultures in finally. The handler tests pass a parsed section
 * element straight to Create, with null for the parent and context arguments.
 */
using System;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;
using FentaVan.Extensions;
using HIT.Contract;
using HIT.Services;
using SellaVia;
using SellaVia.ExceptionHandling;
using Xunit;

namespace HIT.Tests.Core
{
    /// <summary>The settings are process-wide, so the tests that touch them run one after another.</summary>
    [Collection("Setting")]
    public class SettingTests
    {
        [Fact]
        public void ValuesSavedToTheFileAreReadBackAfterReloading()
        {
            // A new GUID file name means Load starts with no stored values.
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".cfg");
            var culture = Thread.CurrentThread.CurrentCulture;
            try
            {
                Setting.Load(file, "Default");
                // Written under a culture with a decimal comma; 040 reads such values back invariantly.
                Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
                // An int, an enum and a double are stored; on reading, the type of the default
                // argument decides how each is converted.
                Setting.SetValue("MainForm", "Left", 120);
                Setting.SetValue("Options", "FormWindowState", FormWindowState.Maximized);
                Setting.SetValue("Options", "MaximumUtilization", 0.85);
                // 042 stores its zoom as its own current-culture text.
                Setting.SetValue("ViewPrinting", "Zoom", 1.5.ToString("0.###"));
                Setting.Save();

                // Reloading from the same file discards the values held in memory, so the asserts
                // see only what Save wrote.
                Setting.Load(file, "Default");

                Assert.Equal(120, Setting.GetValue("MainForm", "Left", 0));
                Assert.Equal(FormWindowState.Maximized, Setting.GetValue("Options", "FormWindowState", FormWindowState.Normal));
                Assert.Equal(0.85, Setting.GetValue("Options", "MaximumUtilization", 1d));
                Assert.Equal(1.5, Setting.GetValue("ViewPrinting", "Zoom", 1d));
                // A key that was never written gives back the default argument.
                Assert.Equal("none", Setting.GetValue("Options", "Missing", "none"));
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
                File.Delete(file);
            }
        }

        [Fact]
        public void ApplicationServicesLoadsTheLanguageServiceFromTheServicesSection()
        {
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".cfg");
            var culture = Thread.CurrentThread.CurrentCulture;
            var uiCulture = Thread.CurrentThread.CurrentUICulture;
            try
            {
                // Setting is loaded from a fresh file before the service is fetched, so the
                // culture stored later goes into that file.
                Setting.Load(file, "Default");
                // App.config lists 007's LanguageServiceFactory under ILanguageService.
                var language = ApplicationServices.getSingletonService<ILanguageService>();
                Assert.NotNull(language);

                // One assignment must set both thread cultures and store the culture name under
                // Culture/CurrentCulture, as the three asserts check.
                language.Culture = new CultureInfo("fr-FR");

                Assert.Equal("fr-FR", Thread.CurrentThread.CurrentCulture.Name);
                Assert.Equal("fr-FR", Thread.CurrentThread.CurrentUICulture.Name);
                Assert.Equal("fr-FR", Setting.GetValue("Culture", "CurrentCulture", string.Empty));
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
                Thread.CurrentThread.CurrentUICulture = uiCulture;
            }
        }
    }

    /// <summary>
    /// Both handler classes are given the section element directly, as the configuration system
    /// would pass it.
    /// </summary>
    public class ServicesConfigHandlerTests
    {
        [Fact]
        public void TheMergePrintingContainerSkipsAServiceThatCannotLoadAndKeepsTheOthers()
        {
            var document = new XmlDocument();
            document.LoadXml("<MergePrintingServices>" +
                             "<service type='HIT.Contract.IPrinting, HIT.Contract' assembly='NoSuchAssembly' implementationType='NoSuch.Factory' />" +
                             "<service type='HIT.Contract.ILanguageService, HIT.Contract' assembly='HIT.Services' implementationType='HIT.Services.Factories.LanguageServiceFactory' />" +
                             "</MergePrintingServices>");

            var container = (System.ComponentModel.Design.IServiceContainer)new ServiceContainerConfigHandler().Create(null, null, document.DocumentElement);

            // The first entry names an assembly that does not exist; the container skips it
            // instead of throwing and has no IPrinting service.
            Assert.Null(container.GetService(typeof(IPrinting)));
            Assert.IsAssignableFrom<ILanguageService>(container.GetService(typeof(ILanguageService)));
            // The container also holds an ApplicationServices instance, which hands out the same
            // language-service object.
            Assert.Same(container.GetService(typeof(ILanguageService)), container.GetService<ApplicationServices>().GetService(typeof(ILanguageService)));
        }

        [Fact]
        public void ACommentAmongTheAdditionalRegistrationsLeavesTheExtraNameRegistered()
        {
            var document = new XmlDocument();
            document.LoadXml("<Services>" +
                             "<service type='HIT.Contract.ILanguageService, HIT.Contract' assembly='HIT.Services' implementationType='HIT.Services.Factories.LanguageServiceFactory'>" +
                             "<AdditionalRegistrations><!-- also as a plain service --><x>SellaVia.Common.IService, SellaVia</x></AdditionalRegistrations></service>" +
                             "</Services>");

            // The comment node is not read as a type name; the x element's text adds IService as a
            // second key for the same service.
            var container = (System.ComponentModel.Design.IServiceContainer)new ServiceContainerConfigHandler().Create(null, null, document.DocumentElement);

            Assert.IsAssignableFrom<ILanguageService>(container.GetService(typeof(SellaVia.Common.IService)));
        }

        [Fact]
        public void AnElementOtherThanServiceIsRefused()
        {
            var document = new XmlDocument();
            document.LoadXml("<Services><!-- a comment is allowed -->" +
                             "<service type='T, A' assembly='A' implementationType='F' />" +
                             "<plugin type='T, A' assembly='A' implementationType='F' /></Services>");

            // ServicesConfigHandler, unlike the container handler above, accepts a comment but
            // throws for an element not named service, and puts the element's name in the message.
            var error = Assert.Throws<ApplicationException>(() => new ServicesConfigHandler().Create(null, null, document.DocumentElement));
            Assert.Contains("plugin", error.Message);
        }
    }

    public class ExceptionInfoTests
    {
        [Fact]
        public void SaveWritesTheMessageAndTheDataEntries()
        {
            var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
            Exception exception;
            // Throwing and catching gives the exception a stack trace, which the report must
            // contain together with this method's name.
            try { throw new InvalidOperationException("Calculation failed"); }
            catch (InvalidOperationException ex) { exception = ex; }
            // The data value contains XML markup; it must come back from the report as the same
            // text.
            exception.Data.Add("Position", "<Position value='Pos 1' />");
            try
            {
                new ExceptionInfo(exception).Save(file);

                var report = XDocument.Load(file).Root;
                Assert.Equal("Calculation failed", report.Element("Message").Value);
                Assert.Contains(nameof(SaveWritesTheMessageAndTheDataEntries), report.Element("StackTrace").Value);
                var entry = Assert.Single(report.Element("Data").Elements("Entry"));
                Assert.Equal("Position", entry.Attribute("key").Value);
                Assert.Equal("<Position value='Pos 1' />", entry.Value);
            }
            finally
            {
                File.Delete(file);
            }
        }
    }

    public class GuardExtensionsTests
    {
        [Fact]
        public void ThrowIfNullNamesTheArgument()
        {
            string serviceContainer = null;

            // Extension methods are static calls, so a null receiver reaches ThrowIfNull and the
            // exception is thrown there, with the given name as ParamName.
            var error = Assert.Throws<ArgumentNullException>(() => serviceContainer.ThrowIfNull(nameof(serviceContainer)));
            Assert.Equal("serviceContainer", error.ParamName);
        }
    }
}
