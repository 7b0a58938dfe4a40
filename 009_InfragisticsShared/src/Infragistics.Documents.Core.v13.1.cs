/*
 * Compile-time string constants that describe the assembly's version, build and naming.
 * AssemblyRef builds its assembly name and configuration from AssemblyVersion's constants, and
 * because these are const fields, referencing code receives copies of their values when it is
 * compiled.
 */
namespace Infragistics.Shared
{
    using System;

    internal sealed class AssemblyVersion
    {
        public const string MajorMinor = "13.1";
        public const string Build = "20131";
        public const string Revision = "2100";
        /// <summary>
        /// Version is its own literal, not built from MajorMinor, Build and Revision, so all four
        /// must be edited together.
        /// </summary>
        public const string Version = "13.1.20131.2100";
        public const string ToolBoxBitmapFolder = "ToolboxBitmaps.CLR2.";
        public const string CompanyName = "Infragistics Inc.";
        public const string EndCopyrightYear = "2012";
        public const string SatelliteContractVersion = "13.1.0.0";
        public const string Configuration = "Release";
        internal const string PublicKeyToken = "7dd5c3163f2cd0cb";

        /// <summary>
        /// The private constructor stops this constants-only class from being instantiated.
        /// </summary>
        private AssemblyVersion()
        {
        }
    }
}


class AssemblyRef
{
    internal const string AssemblyPrefix = "Infragistics";
    public const string BaseResourceName = "Infragistics.Documents.Core.strings";
    /// <summary>
    /// Evaluates to "Infragistics.Documents.Core.v13.1", so changing MajorMinor renames the assembly.
    /// </summary>
    internal const string AssemblyName = AssemblyPrefix + ".Documents.Core" + ".v" + Infragistics.Shared.AssemblyVersion.MajorMinor;
    internal const string AssemblyProduct = AssemblyPrefix + ".Documents.Core";
    internal const string AssemblyDescriptionBase = "Infragistics Document Core class library";
    /// <summary>
    /// Aliases AssemblyVersion.Configuration so both classes report the same build configuration.
    /// </summary>
    internal const string Configuration = Infragistics.Shared.AssemblyVersion.Configuration;
    internal const string ProductTitleSuffix = "";
}
