using System;
using System.IO;
using System.Linq;
using FentaVan.Extensions;
using HIT.Contract;
using HIT.Data.Custom.Elements;
using HIT.Services;
using SellaVia.Common;
using Xunit;

namespace HIT.Tests.Custom
{
    /// <summary>
    /// CustomDatabaseDirectory is process-wide and every runtime's provider opens its files there
    /// when the design code changes, so these tests run alone.
    /// </summary>
    [CollectionDefinition("CustomDatabaseDirectory", DisableParallelization = true)]
    public class CustomDatabaseDirectoryCollection
    {
    }

    /// <summary>027's provider of the user's own elements, from the Services config in a new runtime.</summary>
    [Collection("CustomDatabaseDirectory")]
    public class CustomElementsTests : IDisposable
    {
        private readonly string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
        private readonly string directory = ProgramProperties.CustomDatabaseDirectory;
        private SellaVia.Services.IApplicationService runtime;

        public CustomElementsTests()
        {
            // The provider creates the folder itself.
            ProgramProperties.CustomDatabaseDirectory = folder;
        }

        public void Dispose()
        {
            runtime?.Dispose();
            ProgramProperties.CustomDatabaseDirectory = directory;
            Directory.Delete(folder, true);
        }

        /// <summary>A new runtime loads every configured service again, the provider with the current directory.</summary>
        private ICustomHit2ElementProviderService Provider(string designCode)
        {
            runtime?.Dispose();
            runtime = ApplicationServices.GetInstance().CreateNewRuntime();
            runtime.GetService<IDesignCodeService>().SetCodeAsString(designCode);
            return runtime.GetService<ICustomHit2ElementProviderService>();
        }

        private static Hit2DataElement Element()
        {
            return new Hit2DataElement
            {
                MainType = "HIT-MV", InsulatingWidth = EInsulatingWidth.SP, Length = 1000, Height = 180,
                Tensionbars = 8, Shearbars = 6, CompoundShearBrackets = 2, TensionbarDiameter = 12, ShearbarDiameter = 8,
                ConcreteCover = 35, Concrete = "C25/30", M1 = -25.5, M2 = 0, V1 = 40.2, V2 = 0
            };
        }

        [Fact]
        public void AnAddedElementIsStoredInTheDesignCodesFile()
        {
            Provider("DIN 1045-1 HIT2").CurrentRepository.Add(Element());

            // A later start opens the existing file.
            var stored = (Hit2DataElement)Assert.Single(Provider("DIN 1045-1 HIT2").CurrentRepository);
            Assert.True(File.Exists(Path.Combine(folder, "DIN 1045-1 HIT2.db")));
            Assert.Equal("Element0", stored.Name);
            Assert.Equal(EInsulatingWidth.SP, stored.InsulatingWidth);
            Assert.Equal(8, stored.Tensionbars);
            Assert.Equal(-25.5, stored.M1);
            Assert.Equal("C25/30", stored.Concrete);
        }

        [Fact]
        public void TheCurrentRepositoryFollowsTheDesignCode()
        {
            var provider = Provider("DIN 1045-1 HIT2");
            var din = provider.CurrentRepository;
            din.Add(Element());

            runtime.GetService<IDesignCodeService>().SetCodeAsString("NL HIT2");

            Assert.NotSame(din, provider.CurrentRepository);
            Assert.Empty(provider.CurrentRepository);
            Assert.Single(din);
        }

        [Fact]
        public void ANewElementGetsTheFirstFreeNameAndAStoredNameIsRefused()
        {
            var repository = Provider("SWE HIT2").CurrentRepository;
            var first = Element();
            repository.Add(first);
            repository.Add(Element());

            // Equals compares instances, so the repository's own check lets it pass; the file's key refuses it.
            Assert.Throws<System.Data.SQLite.SQLiteException>(() => repository.Add(first));
            Assert.Equal(new[] { "Element0", "Element1" }, repository.Cast<Hit2DataElement>().Select(e => e.Name).OrderBy(n => n));
        }
    }
}
