/*
 * Class attribute, usable once per class, that registers a task-list item type. Verify accepts
 * only classes that derive from TaskListItemBase, matched by full name, and logs an error
 * otherwise. Register writes the class's full name and its assembly path relative to the
 * application. The interface members are public rather than explicit, so they can also be called
 * directly on the attribute.
 */
using System;
using System.Reflection;
using System.Windows.Forms;

using ELDENIA.ADK.UI.Logging;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	[AttributeUsage(AttributeTargets.Class)]
	public class TaskListItemTypeAttribute : System.Attribute, IRegisterable
	{
		public TaskListItemTypeAttribute() 
		{
		}

		private const string BASE_CLASS_NAME = "ELDENIA.ADK.UI.Logging.TaskListItemBase";	

		#region IRegisterable Members

		public bool Verify( Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			// The cast relies on the attribute being allowed only on classes.
			Type type = (Type)customAttributeProvider;

			// check if task class inherits TaskListItemBase class
			if ( ReflectionHelper.InheritsClass( type, BASE_CLASS_NAME ) )
			{
				return true;
			}
			else
			{
				RegistrationHelper.LogErrorMessage( applicationPackageID, 
												type.Assembly.Location, 
												"Registration of " + type.FullName + " class failed because it doesn't inherit from ELDENIA.ADK.UI.Logging.TaskListItemBase base class.");

				return false;
			}
		}

		public void Register( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			Type type = (Type)customAttributeProvider;
			
			// A relative path is stored instead of the absolute assembly location.
			string assemblyLocation = RegistrationHelper.GetRelativeApplicationPath( type.Assembly.Location );
			
			string fullName = type.FullName;

			TaskListItemTypeElement taskListItemTypeElement = 
				new TaskListItemTypeElement(registry, applicationPackageID, fullName, assemblyLocation, revision);
		}

		public void Unregister( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}

		#endregion
	}
}
