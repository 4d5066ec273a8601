using Microsoft.VisualStudio.TemplateWizard;
using System;
using System.Collections.Generic;
using System.Reflection;
using REX.Common;

namespace Autodesk.REX.Framework
{
    /// <summary>
    /// REXVisualStudioWizard
    /// </summary>
    public class REXVisualStudioWizard : IWizard
    {
        /// <summary>
        /// The wizard
        /// </summary>
        private IWizard wizard;

        /// <summary>
        /// Befores the opening file.
        /// </summary>
        /// <param name="projectItem">The project item.</param>
        public void BeforeOpeningFile(EnvDTE.ProjectItem projectItem)
        {
            if (wizard != null)
            {
                wizard.BeforeOpeningFile(projectItem);
            }
        }
        /// <summary>
        /// Projects the finished generating.
        /// </summary>
        /// <param name="project">The project.</param>
        public void ProjectFinishedGenerating(EnvDTE.Project project)
        {
            if (wizard != null)
            {
                wizard.ProjectFinishedGenerating(project);
            }
        }
        /// <summary>
        /// Projects the item finished generating.
        /// </summary>
        /// <param name="projectItem">The project item.</param>
        public void ProjectItemFinishedGenerating(EnvDTE.ProjectItem projectItem)
        {
            if (wizard != null)
            {
                wizard.ProjectItemFinishedGenerating(projectItem);
            }
        }
        /// <summary>
        /// Runs the finished.
        /// </summary>
        public void RunFinished()
        {
            if (wizard != null)
            {
                wizard.RunFinished();
            }
        }

        /// <summary>
        /// Runs the started.
        /// </summary>
        /// <param name="automationObject">The automation object.</param>
        /// <param name="replacementsDictionary">The replacements dictionary.</param>
        /// <param name="runKind">The run kind.</param>
        /// <param name="customParams">The custom parameters.</param>
        public void RunStarted(object automationObject, Dictionary<string, string> replacementsDictionary, WizardRunKind runKind, object[] customParams)
        {
            string version;
            string wizardclass;
            string wizardassembly;
            // Each template parameter is optional; a missing version gives an empty VersionName,
            // and the wizard assembly and class fall back to fixed defaults.
            if (!replacementsDictionary.TryGetValue("$REXSDKVersion$", out version))
            {
                version = "";
            }
            if (!replacementsDictionary.TryGetValue("$REXSDKWizardAssembly$", out wizardassembly))
            {
                wizardassembly = "REX.ProjectWizard";
            }
            if (!replacementsDictionary.TryGetValue("$REXSDKWizardClass$", out wizardclass))
            {
                wizardclass = "REX.ProjectWizard.Wizard";
            }

            // The wizard assembly is found by the same folder search used for assembly resolution,
            // with the template's SDK version choosing the install environment.
            Assembly assembly = REXAssemblies.Resolve(this, new ResolveEventArgs(wizardassembly), version, Assembly.GetExecutingAssembly());
            if (assembly != null)
            {
                // A type that is missing or does not implement IWizard leaves wizard null, and
                // every later step quietly does nothing.
                wizard = assembly.CreateInstance(wizardclass) as IWizard;
                if (wizard != null)
                {
                    wizard.RunStarted(automationObject, replacementsDictionary, runKind, customParams);
                }
            }
        }

        /// <summary>
        /// Shoulds the add project item.
        /// </summary>
        /// <param name="filePath">The file path.</param>
        /// <returns></returns>
        public bool ShouldAddProjectItem(string filePath)
        {
            // With no inner wizard, no project item is added.
            return ((wizard != null) && wizard.ShouldAddProjectItem(filePath));
        }
    }
}
