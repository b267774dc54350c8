// Stand-in for the host API (not the real product): the base of an extension's composer. The host
// (here stubs/MeridianClient or a test) sets ExtensionHost and raises the events through the public
// Raise* methods.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using FenveTor.InnoCielo.Meridian.Extensions;
using FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.InnoCielo.Meridian.Design
{
  public partial class BCExtension : Component, IBCExtension
  {
    public string DisplayName { get; set; }

    /// <summary>Set by the host before it raises DataInitialize.</summary>
    public IBCExtensionHost ExtensionHost { get; set; }

    public List<BCExtensionCommandItem> Commands { get; } = new List<BCExtensionCommandItem>();

    public virtual List<BCExtensionPageControl> Pages => new List<BCExtensionPageControl>();

    public virtual List<BCExtensionPageControl> WizardPages => new List<BCExtensionPageControl>();

    BCExtension IBCExtension.Composer => this;

    public event EventHandler<InitializeEventArgs> DataInitialize;
    public event EventHandler DataRelease;
    public event EventHandler<ExtensionRegisterEventArgs> ExtensionRegister;
    public event EventHandler<ExtensionRegisterEventArgs> ExtensionUnregister;
    public event EventHandler<CommandItemEventArgs> CommandLoad;
    public event EventHandler<CommandItemEventArgs> CommandExecute;

    public void RaiseDataInitialize(InitializeEventArgs e) => DataInitialize?.Invoke(this, e);

    public void RaiseDataRelease() => DataRelease?.Invoke(this, EventArgs.Empty);

    public void RaiseExtensionRegister(ExtensionRegisterEventArgs e) => ExtensionRegister?.Invoke(this, e);

    public void RaiseExtensionUnregister(ExtensionRegisterEventArgs e) => ExtensionUnregister?.Invoke(this, e);

    /// <summary>Before the host shows a command: the command's Load, then the composer's CommandLoad.</summary>
    public void RaiseCommandLoad(BCExtensionCommandItem command)
    {
      (command as BCExtensionCommand)?.RaiseLoad(new CommandEventArgs { CurrentObject = ExtensionHost?.CurrentObject });
      CommandLoad?.Invoke(this, new CommandItemEventArgs { Command = command, CurrentObject = ExtensionHost?.CurrentObject });
    }

    /// <summary>When the user picks a command: the command's Execute, then the composer's CommandExecute.</summary>
    public void RaiseCommandExecute(BCExtensionCommandItem command)
    {
      (command as BCExtensionCommand)?.RaiseExecute(new CommandEventArgs { CurrentObject = ExtensionHost?.CurrentObject });
      CommandExecute?.Invoke(this, new CommandItemEventArgs { Command = command, CurrentObject = ExtensionHost?.CurrentObject });
    }

    public static void AddExtensionToClass(BCEnvironment environment, BCComRef extension, ObjectKind kind)
    {
      extension.Attach(UIExtensionAttachment.Class, ((int)kind).ToString());
    }

    public static void RemoveExtensionFromClass(BCEnvironment environment, BCComRef extension, ObjectKind kind)
    {
      extension.Detach(UIExtensionAttachment.Class, ((int)kind).ToString());
    }

    public static void AddExtensionToDocumentType(BCEnvironment environment, BCComRef extension, BCDocumentType documentType)
    {
      extension.Attach(UIExtensionAttachment.DocumentType, documentType.ID);
    }

    public static void RemoveExtensionFromDocumentType(BCEnvironment environment, BCComRef extension, BCDocumentType documentType)
    {
      extension.Detach(UIExtensionAttachment.DocumentType, documentType.ID);
    }

    public static void AddExtensionToFolderType(BCEnvironment environment, BCComRef extension, BCFolderType folderType)
    {
      extension.Attach(UIExtensionAttachment.FolderType, folderType.ID);
    }

    public static void RemoveExtensionFromFolderType(BCEnvironment environment, BCComRef extension, BCFolderType folderType)
    {
      extension.Detach(UIExtensionAttachment.FolderType, folderType.ID);
    }

    /// <summary>Raises any event of the composer by name (for the document, briefcase and workflow
    /// events the stand-in client does not raise itself).</summary>
    public void RaiseEvent(string eventName, EventArgs e)
    {
      var field = typeof(BCExtension).GetField(eventName, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
      ((Delegate)field?.GetValue(this))?.DynamicInvoke(this, e);
    }
  }
}
