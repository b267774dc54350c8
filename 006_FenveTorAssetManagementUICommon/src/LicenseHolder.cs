/*
 * Keeps, for each extension, a cloned repository on which a license was claimed, so later
 * TryToClaim calls can reuse the claim and Release can drop it by disposing that clone.
 */
using System;
using System.Collections.Generic;
using Design = FenveTor.InnoCielo.Meridian.Design;
using Server = FenveTor.InnoCielo.Meridian.Server;

namespace FenveTor.AssetManagement.UICommon
{
	public static class LicenseHolder
	{

		/// <summary>
		///  Пытается обеспечить расширение текущего репозитория лицензией системы выполнения функций управления документооборотом.
		/// </summary>
		/// <param name="extension"></param>
		/// <returns><see langword="true"/>, если расширение является обладателем лицензии системы выполнения функций управления документооборотом, и </returns>
		public static bool TryToClaim(Design.BCExtension extension)
		{
			if (extension == null)
				throw new ArgumentNullException("extension");
			Server.BCRepository repository;
			// An entry is reused only if its repository and license are both alive; otherwise the
			// old clone is disposed and a new claim is tried.
			granteeToClaimRepository.TryGetValue(extension, out repository);
			if( repository != null && !repository.IsDisposed  )
			{
				if (repository.AMLicense != null && !repository.AMLicense.IsDisposed)
					return true;
				repository.Dispose();
			}

            repository = extension.ExtensionHost.Repository.Clone();
            // A null result means the claim failed, so the fresh clone is disposed and nothing is
            // stored.
            if (Utilities.TryToClaimLicense(repository.AMServer, true) == null)
            {
                repository.Dispose();
                return false;
            }

			granteeToClaimRepository[extension] = repository;
			return true;
		}

		/// <summary>
		/// Checks only that an entry exists, not that its repository or license is still alive.
		/// </summary>
		public static bool IsGrantee( Design.BCExtension extension )
		{
			return granteeToClaimRepository.ContainsKey(extension);
		}

		/// <summary>
		/// Does nothing for an extension that has no entry.
		/// </summary>
		public static void Release( Design.BCExtension extension )
		{
			if ( extension == null )
				throw new ArgumentNullException("extension");
			if (!granteeToClaimRepository.ContainsKey(extension))
				return;
            Server.BCRepository repository = granteeToClaimRepository[extension];
			if ( !repository.IsDisposed )
				repository.Dispose();
			granteeToClaimRepository.Remove( extension );
		}

		#region [ InternalData  ]
		private static Dictionary<Design.BCExtension, Server.BCRepository>
			granteeToClaimRepository =
				new Dictionary<Design.BCExtension, Server.BCRepository>();
		#endregion
	}
}
