using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Configuration;
using Solrovia.Peripheral.Common;
using Solrovia.Peripheral.Common.ObjectID;
using Solrovia.GMS_API;
using Solrovia.GMS_API.Database;
using Solrovia.GMS_API.Database.CardAccess;
using Solrovia.GMS_API.AccessControl;
using Solrovia.GMS_API.AccessControl.AccessCard;
using Solrovia.GMS_API.AccessControl.Cardholder;
using Solrovia.GMS_API.ServerEnvironment.NamedIDs;
using Solrovia.GMS_API.Operators;
using Solrovia.GMS_API.Operators.Privileges;
using Solrovia.GMS_API.Data;
using Solrovia.GMS_API.Data.OperationResults;
using Solrovia.GMS_API.Web2GMS;
using Solrovia.GMS_API.RTUWrapper;
using Solrovia.GMS_API.Partitioning;

using Solrovia.GMS_API.GMS_Legacy;

namespace Solrovia.GMS_API.APIClient.AccessControl
{
	public class AccessCards
	{
	#region Private Fields
		private SourceOfAction					m_sourceOfAction;
		private GMSOperatorPrivileges			m_operatorPrivs;
	#endregion	// Private Fields

	#region Constructors and Destructors
		/// <summary>
		/// Construct an instance of this class
		/// </summary>
		/// <param name="operatorPrivs"></param>		
		/// <param name="sourceOfAction"></param>
		internal AccessCards( GMSOperatorPrivileges operatorPrivs, SourceOfAction sourceOfAction )
		{
			m_operatorPrivs = operatorPrivs;
			m_sourceOfAction = sourceOfAction;
		}
	#endregion	// Constructors and Destructors
	#region Public method
		/// <summary>
		/// Obtain a cardholder information with a cardholder id.
		/// </summary>
		/// <param name="holderId">the cardholder id of the cardholder info to be obtained.</param>
		/// <returns>
		/// CardholderInfo of the cardholder id supplied, returns CardholderInfo = null when id not found.
		/// </returns>
		public CardholderInfo GetCardholderInfo( CardholderID holderId )
		{
			// Create CardholderInfo
			CardholderInfo chi = Database.CardAccess.CardholderAndCardInfo.GetCardHolderInfo( holderId );
			if (chi == null)
			{
				return null;
			}
			else
			{
				// resolve other information from NamedIDManager
				NamedIDManager manager = new NamedIDManager();
				NamedID temp = chi.PersonalDetails.Department;
				manager.Resolve(ref temp);
				temp = chi.PersonalDetails.Title;
				manager.Resolve(ref temp);
				return chi;
			}
		}

		public LastAccessInfo GetLastAccessInfo(CardUniqueID id)
		{
			return CardholderAndCardInfo.GetLastAccessInfo(id);
		}
		/// <summary>
		/// Obtain a card information with a card id.
		/// </summary>
		/// <param name="cardId">the card id of the card info to be obtained.</param>
		/// <returns>
		/// CardInfo of the card id supplied, returns CardInfo = null when id not found.
		/// </returns>
		public CardInfo GetCardInfo( CardUniqueID cardId )
		{
			// Create CardInfo
			CardInfo ci = Database.CardAccess.CardholderAndCardInfo.GetCardInfo( cardId );
			if (ci == null)
			{
				return null;
			}
			else
			{
				// resolve other information from NamedIDManager
				NamedIDManager manager = new NamedIDManager();
				NamedID temp = ci.CardStatus;
				manager.Resolve(ref temp);
				temp = ci.CardType;
				manager.Resolve(ref temp);
				temp = ci.UserType;
				manager.Resolve(ref temp);
				int passportCount;
				int i;
				if (Database.CardAccess.CardholderAndCardInfo.IsKindOfTemporary( cardId ))
				{
					passportCount = ci.Access.GetTempCount();
					for (i = 0; i < passportCount; i++)
					{
						Passport tempGagPassport = ci.Access.GetTempGagPassport(i);
						Passport tempFagPassport = ci.Access.GetTempFagPassport(i);
						tempGagPassport.Name = GlobalAccessGroup.GetGAGNameById( tempGagPassport.ID );
						tempFagPassport.Name = FloorAccessGroup.GetFagNameById( tempFagPassport.ID );
						if( tempGagPassport.Name == "" ) tempGagPassport.ID = 0;
						if( tempFagPassport.Name == "" ) tempFagPassport.ID = 0;
					}
					ci.MasterCardID = Database.CardAccess.CardholderAndCardInfo.GetMasterCardID( cardId );
				}
				else//Not Temporary
				{
					passportCount = ci.Access.GetPermCount();
					for (i = 0; i < passportCount; i++)
					{
						Passport gagPassport = ci.Access.GetGagPassport(i);
						Passport fagPassport = ci.Access.GetFagPassport(i);
						gagPassport.Name = GlobalAccessGroup.GetGAGNameById( gagPassport.ID );
						fagPassport.Name = FloorAccessGroup.GetFagNameById( fagPassport.ID );
						if( gagPassport.Name == "" ) gagPassport.ID = 0;
						if( fagPassport.Name == "" ) fagPassport.ID = 0;
					}
					ci.TemporaryCardID = Database.CardAccess.CardholderAndCardInfo.GetTemporaryCardID( cardId );
				}
				ci.Access.DefragPassports();
				return ci;
			}
		}
		///<summary>
		///	Ask GMS to check the cardInfo
		///</summary>
		///<param name="cardId">the target card ID to re-check</param>
		///<return>whether any errors occurred or not</return>
		public bool CheckCardInfo( CardUniqueID cardId )
		{
			return CardholderAndCardInfo.CheckCardInfo(cardId);
		}
		
		/// <summary>
		/// Add a new card info to the GMS system.
		/// </summary>
		/// <param name="cardId">the card id of the card info to be added into GMS system.</param>
		/// <param name="newinfo">CardInfo to be added into GMS system.</param>
		/// <returns>
		/// Operation Result (no rights, success, no port access, failed)
		/// </returns>
		public eCardOperationResult AddCardInfo( CardUniqueID cardId, CardInfo newInfo )
		{
			// ----------------LICENSE CHECK-------------------------------- 
			if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
				throw new Exception("APIClientContext: expired or invalid GMS license");
			// ------------------------------------------------------------

			if (!m_operatorPrivs.CanCreateCard())
			{
				return eCardOperationResult.NoRights;
			}
			NamedIDManager manager = new NamedIDManager();
			NamedID temp = newInfo.CardStatus;
			manager.Resolve(ref temp);
			temp = newInfo.CardType;
			manager.Resolve(ref temp);
			temp = newInfo.UserType;
			manager.Resolve(ref temp);
			return GMS_Gate.GetInstance().AddCardInfo(cardId, newInfo, m_sourceOfAction);
		}
		
		/// <summary>
		/// Add a new cardholder info to the GMS system. Obsolete, use AddNewCard instead.
		/// </summary>
		/// <param name="holderId">the cardholder id of the cardholder to be added.</param>
		/// <param name="newInfo">CardholderInfo to be added into GMS system.</param>
		/// <returns>Operation Result</returns>
		[Obsolete("The method is not implemented. Use AddNewCard instead")]
		public eCardholderOperationResult AddCardholder( CardholderID holderId, CardholderInfo newInfo )
		{
			// ----------------LICENSE CHECK-------------------------------- 
			if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
				throw new Exception("APIClientContext: expired or invalid GMS license");
			// ------------------------------------------------------------

			if (!m_operatorPrivs.CanCreateCard())
			{
				throw new OperatorPrivilegesException();
			}

			NamedIDManager manager = new NamedIDManager();
			NamedID temp = newInfo.PersonalDetails.Department;
			manager.Resolve(ref temp);
			temp = newInfo.PersonalDetails.Title;
			manager.Resolve(ref temp);

			return GMS_Gate.GetInstance().AddCardholder(holderId, newInfo, m_sourceOfAction);
		}
		
		/// <summary>
		/// Add a new Card and its associated Cardholder information to the GMS system.
		/// </summary>
		/// <param name="newCardInfo">the CardInfo to be added into GMS system.</param>
		/// <param name="newCardholderInfo">the CardholderInfo to be added into GMS system.</param>
		/// <returns>
		/// Operation Result (no rights, success, no port access, failed)
		/// </returns>
		public eCardOperationResult AddNewCard( CardInfo newCardInfo, CardholderInfo newCardholderInfo)
		{
			// ----------------LICENSE CHECK-------------------------------- 
			if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
				throw new Exception("APIClientContext: expired or invalid GMS license");
			// ------------------------------------------------------------

			if (!m_operatorPrivs.CanCreateCard())
			{
				return eCardOperationResult.NoRights;
			}
			
			NamedIDManager manager = new NamedIDManager();
			NamedID temp = newCardInfo.CardStatus;
			manager.Resolve(ref temp);
			temp = newCardInfo.CardType;
			manager.Resolve(ref temp);
			temp = newCardInfo.UserType;
			manager.Resolve(ref temp);
			temp = newCardholderInfo.PersonalDetails.Department;
			manager.Resolve(ref temp);
			temp = newCardholderInfo.PersonalDetails.Title;
			manager.Resolve(ref temp);
			bool bOnlyKindOfTemporary = false;
			if (newCardInfo.LinkedParent != null)
			{
				CardInfo parentInfo = GetCardInfo(newCardInfo.LinkedParent);
				bOnlyKindOfTemporary = !parentInfo.Access.Equals(newCardInfo.Access);
			}
			return GMS_Gate.GetInstance().AddNewCard(newCardInfo, newCardholderInfo, m_sourceOfAction, false);
		}
		
		/// <summary>
		/// Add a new Temporary Card to the GMS system.
		/// </summary>
		/// <param name="masterCard">the unique card id of the master card.</param>
		/// <param name="tempCard">the CardInfo to be added as Temporary Card</param>
		/// <returns>
		/// Operation Result (no rights, success, no port access, failed)
		/// </returns>
		public eCardOperationResult AddTemporaryCard( CardUniqueID masterCard, CardInfo tempCard)
		{
			// ----------------LICENSE CHECK-------------------------------- 
			if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
				throw new Exception("APIClientContext: expired or invalid GMS license");
			// ------------------------------------------------------------

			if (!m_operatorPrivs.CanCreateCard())
			{
				return eCardOperationResult.NoRights;
			}

			CardholderInfo holderInfo = GetCardholderInfo( new CardholderID( masterCard ) );
			return GMS_Gate.GetInstance().AddTemporaryCard(masterCard, tempCard, holderInfo, m_sourceOfAction);
		}
		
		/// <summary>
		/// Delete the specified card from the GMS system.
		/// </summary>
		/// <param name="cardId">the card id of the card info to be deleted from the GMS system.</param>
		/// <returns>
		/// Operation Result(no rights, success, no port access, failed)
		/// </returns>
		public eCardOperationResult DeleteCard( CardUniqueID cardId )
		{
			// ----------------LICENSE CHECK-------------------------------- 
			if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
				throw new Exception("APIClientContext: expired or invalid GMS license");
			// ------------------------------------------------------------

			bool isTemporary = CardholderAndCardInfo.IsKindOfTemporary( cardId );
			
			if( !isTemporary && !m_operatorPrivs.CanDeleteCard() )
			{
				return eCardOperationResult.NoRights;
			}
			else if ( isTemporary )
			{
				return ReturnTemporaryCard( cardId );
			}
			else
			{
				CardInfo cInfo = GetCardInfo( cardId );
				if (cInfo != null)
				{
					cInfo.TemporaryCardID = GetAssociatedTemporaryCard(cardId);
					return GMS_Gate.GetInstance().DeleteCard(cInfo, m_sourceOfAction);
				}
				else
					return eCardOperationResult.Success;
			}
		}

		/// <summary>
		/// Delete the specified card from the GMS system without reading its stored card information.
		/// </summary>
		/// <param name="cardId">the card id of the card info to be deleted from the GMS system.</param>
		/// <returns>
		/// Operation Result(no rights, success, no port access, failed)
		/// </returns>
		public eCardOperationResult ForceDeleteCard( CardUniqueID cardId )
		{
			// ----------------LICENSE CHECK-------------------------------- 
			if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
				throw new Exception("APIClientContext: expired or invalid GMS license");
			// ------------------------------------------------------------

			if( !m_operatorPrivs.CanDeleteCard() )
			{
				return eCardOperationResult.NoRights;
			}
			
			if( CardholderAndCardInfo.IsKindOfTemporary( cardId ))
			{
				return ReturnTemporaryCard( cardId );
			}

            CardInfo cInfo = new CardInfo(cardId);
            cInfo.TemporaryCardID = GetAssociatedTemporaryCard(cardId);
            return GMS_Gate.GetInstance().DeleteCard(cInfo, m_sourceOfAction);
		}

		/// <summary>
		/// Download the specified card only into a single RTU.
		/// </summary>
		/// <param name="cardId">the unique card id of the card to be downloaded.</param>
		/// <param name="rtuNo">the RTU number that the card will be downloaded to.</param>
		/// <returns>
		/// Operation Result(no rights, success, no port access, failed)
		/// </returns>
		public eCardOperationResult DownloadCardIntoSingleRTU( CardUniqueID cardId, ushort rtuNo)
		{
			// ----------------LICENSE CHECK-------------------------------- 
			if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
				throw new Exception("APIClientContext: expired or invalid GMS license");
			// ------------------------------------------------------------

			if( !m_operatorPrivs.CanSaveCard() )
			{
				return eCardOperationResult.NoRights;
			}

			return GMS_Gate.GetInstance().DownloadCardIntoSingleRTU( cardId, rtuNo, m_sourceOfAction );
		}

		/// <summary>
		/// Delete the specified cardholder from the GMS system.
		/// </summary>
		/// <param name="holderId">the holder id of the cardholder to be deleted from the GMS system.</param>
		/// <returns>
		/// Operation Result(no rights, success, no port access, failed)
		/// </returns>
		public eCardholderOperationResult DeleteCardholder( CardholderID holderId )
		{
			// ----------------LICENSE CHECK-------------------------------- 
			if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
				throw new Exception("APIClientContext: expired or invalid GMS license");
			// ------------------------------------------------------------

			if (!m_operatorPrivs.CanDeleteCard())
			{
				return eCardholderOperationResult.NoRights;
			}
			eCardholderOperationResult re = eCardholderOperationResult.Success;
			CardUniqueID[] linkedCards = GetLinkedCards(holderId);
			eCardOperationResult ret = DeleteCard(holderId.CardID);
			if (ret == eCardOperationResult.CannotAccessSomePorts)
				re = eCardholderOperationResult.CannotAccessSomePorts;
			if(ret == eCardOperationResult.Failed)
				return eCardholderOperationResult.Failed;

			if (linkedCards != null)
			{
				foreach (CardUniqueID id in linkedCards)
				{
					if (this.CanDeleteCard(id) != eCardOperationResult.Success)
					{
						re = eCardholderOperationResult.CannotAccessSomePorts;
					}
					else
					{
						if (DeleteCard(id) != eCardOperationResult.Success)
							return eCardholderOperationResult.Failed;
					}
				}
			}
			return re;
		}

		/// <summary>
		/// Modify a card information stored in the GMS system.
		/// </summary>
		/// <param name="cardId">the original card id of the card to be updated.</param>
		/// <param name="updatedInfo">the updated card information.</param>
		/// <returns>
		/// Operation Result (no rights, success, no port access, failed)
		/// </returns>
		public eCardOperationResult ChangeCardInfo( CardUniqueID cardId,
													CardInfo updatedInfo,
													bool bChangedCardAccess,
													bool bChangedCardDetail)
		{
			// ----------------LICENSE CHECK-------------------------------- 
			if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
				throw new Exception("APIClientContext: expired or invalid GMS license");
			// ------------------------------------------------------------

			if (!m_operatorPrivs.CanSaveCard())
			{
				return eCardOperationResult.NoRights;
			}

			try
			{
				NamedIDManager manager = new NamedIDManager();
				NamedID temp = updatedInfo.CardStatus;
				manager.Resolve(ref temp);
				temp = updatedInfo.CardType;
				manager.Resolve(ref temp);
				temp = updatedInfo.UserType;
				manager.Resolve(ref temp);
				CardholderID holderId = new CardholderID(updatedInfo.CardID);
				CardholderInfo CurrInfo = GetCardholderInfo(holderId);
				if (CurrInfo == null)
				{
					return eCardOperationResult.NoCodeDefined;
				}
				if (updatedInfo.LinkedParent == null)
				{
					CardUniqueID[] LinkedCards = GetLinkedCards(holderId);
					if (LinkedCards != null && LinkedCards.Length > 0)
					{
						updatedInfo.LinkedParent = LinkedCards[0];
					}
				}
				if (updatedInfo.MasterCardID == null)
				{
					if (CardholderAndCardInfo.IsKindOfTemporary(updatedInfo.CardID))
					{
						updatedInfo.MasterCardID = CardholderAndCardInfo.GetMasterCardID(updatedInfo.CardID);
					}
				}

                return GMS_Gate.GetInstance().ChangeCardInfo(m_sourceOfAction, updatedInfo, CurrInfo,
                    bChangedCardAccess, bChangedCardDetail);
			}
			catch
			{
				return eCardOperationResult.Failed;
			}
		}
		
		/// <summary>
		/// Modify a cardholder information stored in the GMS system.
		/// </summary>
		/// <param name="holderId">the cardholder id of cardholder to be updated.</param>
		/// <param name="updatedInfo">the updated CardholderInfo.</param>
		/// <returns>
		/// Operation Result (no rights, success, no port access, failed)
		/// </returns>
		public eCardholderOperationResult ChangeCardholder( CardholderID holderId, CardholderInfo updatedInfo)
		{
			// ----------------LICENSE CHECK-------------------------------- 
			if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
				throw new Exception("APIClientContext: expired or invalid GMS license");
			// ------------------------------------------------------------

			if (!m_operatorPrivs.CanSaveCard())
			{
				return eCardholderOperationResult.NoRights;
			}

			try
			{
				NamedIDManager manager = new NamedIDManager();
				NamedID temp = updatedInfo.PersonalDetails.Department;
				manager.Resolve(ref temp);
				temp = updatedInfo.PersonalDetails.Title;
				manager.Resolve(ref temp);

				CardInfo CurrInfo = GetCardInfo(holderId.CardID);
				if (CurrInfo == null)
				{
					return eCardholderOperationResult.CodeMismatch;
				}
				if (CurrInfo.LinkedParent == null)
				{
					CardUniqueID[] LinkedCards = GetLinkedCards(holderId);
					if (LinkedCards != null && LinkedCards.Length > 0)
					{
						CurrInfo.LinkedParent = LinkedCards[0];
					}
				}
				if (CurrInfo.MasterCardID == null)
				{
					if (CardholderAndCardInfo.IsKindOfTemporary(CurrInfo.CardID))
					{
						CurrInfo.MasterCardID = CardholderAndCardInfo.GetMasterCardID(CurrInfo.CardID);
					}
				}
				return GMS_Gate.GetInstance().ChangeCardholder(holderId, updatedInfo, CurrInfo, m_sourceOfAction);
			}
			catch
			{
				return eCardholderOperationResult.Failed;
			}
		}
		
		public eCardOperationResult ReturnTemporaryCard(CardUniqueID cardId)
		{
			CardInfo cInfo = GetCardInfo(cardId);
			if (cInfo == null)
			{
				return eCardOperationResult.NoCodeDefined;
			}
			try
			{
                return GMS_Gate.GetInstance().ReturnTemporaryCard(cInfo, m_sourceOfAction);
            }
			catch
			{
				return eCardOperationResult.Failed;
			}
		}

		public CardUniqueID[] GetLinkedCards(CardholderID holderId)
		{
			CardUniqueID[] Temp = CardholderAndCardInfo.GetIssuedCards(holderId.CardID);
			if (Temp == null) return null;
			else
			{
				ArrayList Cards = new ArrayList();
				for (int i = 0; i < Temp.Length; i++)
				{
					Cards.Add(Temp[i]);
				}
				return (CardUniqueID[]) Cards.ToArray(typeof (CardUniqueID));
			}
		}
		
		
		public CardUniqueID GetAssociatedTemporaryCard(CardUniqueID mainCard)
		{
			return Solrovia.GMS_API.Database.CardAccess.CardholderAndCardInfo.GetTemporaryCardID(mainCard);
		}
		

		/// <summary>
		/// Replace a card and its associated cardholder information stored in the GMS system.
		/// </summary>
		/// <param name="originalCardId">the original card id of the card to be replaced.</param>
		/// <param name="newCardInfo">the newly created card to replace the card with.</param>
		/// <param name="newCardholderInfo">the group information of the newly created card.</param>
		/// <returns>
		/// Operation Result (no rights, success, no port access, failed)
		/// </returns>
		public eCardOperationResult ReplaceCard( CardUniqueID originalCardId, CardInfo newCardInfo, CardholderInfo newCardholderInfo)
		{
			// ----------------LICENSE CHECK-------------------------------- 
			if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
				throw new Exception("APIClientContext: expired or invalid GMS license");
			// ------------------------------------------------------------

			if (!m_operatorPrivs.CanCreateCard())
			{
				return eCardOperationResult.NoRights;
			}

			try
			{
				return GMS_Gate.GetInstance().ReplaceCard(originalCardId, newCardInfo, newCardholderInfo, m_sourceOfAction);
			}
			catch
			{
				return eCardOperationResult.Failed;
			}
		}
		
		/// <summary>
		/// Obtain a card template from the GMS system.
		/// </summary>
		/// <param name="templateID">the id of the card template to be obtained.</param>
		/// <param name="ci">outgoing group information of the card template.</param>
		/// <param name="chi">outgoing group information of the card template.</param>
		/// <returns>
		/// Operation Result (no rights, success, no port access, failed)
		/// </returns>
		public eCardOperationResult GetCardTemplate( int templateID, ref CardInfo ci, ref CardholderInfo chi )
		{
			CardTemplate ct = CardTemplates.GetCardTemplate( templateID );

			if( ct != null )
			{
				ExpandedCardTemplate ect = new ExpandedCardTemplate( ct );
				if (((CardTemplate)ect).accessLevelTemplateName != string.Empty)
				{
					ect.cardAccess = AccessLevelTemplate.GetTemplate(((CardTemplate)ect).accessLevelTemplateName);
					if( ect.cardAccess != null )
					{
						int passportCount = (int)GmsDefine.gmsHARDWARE_GLOBAL_AREA_MAX;
						for (int i = 0; i < passportCount; i++)
						{
							Passport gagPassport = ect.cardAccess.GetGagPassport(i);
							Passport fagPassport = ect.cardAccess.GetFagPassport(i);
							if( gagPassport != null && gagPassport.ID != 0 )
							{
								gagPassport.Name = GlobalAccessGroup.GetGAGNameById( gagPassport.ID );
							}
							if( fagPassport != null && fagPassport.ID != 0 )
							{
								fagPassport.Name = FloorAccessGroup.GetFagNameById( fagPassport.ID );
							}
						}
						passportCount = (int)GmsDefine.gmsTEMPORARY_ACCESS_PASSPORT_COUNT;
						for (int i = 0; i < passportCount; i++)
						{
							Passport tempGagPassport = ect.cardAccess.GetTempGagPassport(i);
							Passport tempFagPassport = ect.cardAccess.GetTempFagPassport(i);
							if( tempGagPassport != null && tempGagPassport.ID != 0 )
							{
								tempGagPassport.Name = GlobalAccessGroup.GetGAGNameById( tempGagPassport.ID );
							}
							if( tempFagPassport != null && tempFagPassport.ID != 0 )
							{
								tempFagPassport.Name = FloorAccessGroup.GetFagNameById( tempFagPassport.ID );
							}
						}
					}
				}
				ect.CopyToCardInfo( ref ci );
				ect.CopyToCardholderInfo( ref chi );
				return eCardOperationResult.Success;
			}
			else
			{
				return eCardOperationResult.NoCodeDefined;
			}
		}
		///<summary>
		///	Get the location info to the given zipcode from the Server
		///</summary>
		///<param name="csz">
		public bool GetLocationByZipcode( ref Location csz )
		{
			return LocationDB.GetLocationByZipcode( ref csz );
		}
		
		///<summary>
		///	Get the location info to the given City/State from the Server
		///</summary>
		///<param name="csz">
		///<return>
		public bool GetLocationByCityAndState( ref Location csz )
		{
			return LocationDB.GetLocationByCityAndState( ref csz );
		}
		
		///<summary>
		///	Update the location info to the given zipcode from the Server
		///</summary>
		///<param name="csz">
		public void UpdateLocationByZipcode( Location csz )
		{
			// ----------------LICENSE CHECK-------------------------------- 
			if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
				throw new Exception("APIClientContext: expired or invalid GMS license");
			// ------------------------------------------------------------

			LocationDB.UpdateLocationByZipcode( csz );
		}

		///<summary>
		///	Add a new location info to the given zipcode from the Server
		///</summary>
		///<param name="csz">
		public void AddLocation( Location csz )
		{
			// ----------------LICENSE CHECK-------------------------------- 
			if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
				throw new Exception("APIClientContext: expired or invalid GMS license");
			// ------------------------------------------------------------

			LocationDB.AddLocation( csz );
		}
		///<summary>
		///	Sets the photo and/or signature of the cardholder.
		///</summary>
		///<param name="ChID">
		///<param name="signatureData">
		public void SetCardholderPhotoAndSignature( CardholderID chID, byte[] photoData, ImageFormat phImageType, byte[] signatureData,ImageFormat signImageType )
		{
			// ----------------LICENSE CHECK-------------------------------- 
			if (License.CheckGmsLicence() != License.tGmsLicenseValidity.GmsLicenseValid)
				throw new Exception("APIClientContext: expired or invalid GMS license");
			// ------------------------------------------------------------

			//Convert all image format to JPEG only
			if(photoData!=null && 
				(phImageType == ImageFormat.Bmp ||
				phImageType == ImageFormat.Png ||
				phImageType == ImageFormat.Tiff ||
				phImageType == ImageFormat.Jpeg))
			{
				MemoryStream ms=new MemoryStream(photoData);
				Image image = Image.FromStream(ms);
			
				MemoryStream msOut = new MemoryStream();
				image.Save(msOut, ImageFormat.Jpeg);
			
				photoData=new byte[msOut.Length];
				Array.Copy(msOut.GetBuffer(),0,photoData,0,msOut.Length);
			}

			if(signatureData!=null && 
				(signImageType == ImageFormat.Bmp ||
				signImageType == ImageFormat.Png ||
				signImageType == ImageFormat.Tiff ||
				phImageType == ImageFormat.Jpeg))
			{
				MemoryStream ms=new MemoryStream(signatureData);
				Image image = Image.FromStream(ms);
			
				MemoryStream msOut = new MemoryStream();
				image.Save(msOut, ImageFormat.Jpeg);
			
				signatureData=new byte[msOut.Length];
				Array.Copy(msOut.GetBuffer(),0,signatureData,0,msOut.Length);
			}

			if( photoData != null && photoData.Length != 0 )
			{
				GMS_Gate.GetInstance().SetCardholderPhoto( chID, photoData, m_sourceOfAction );
			}
			if(signatureData!=null && signatureData.Length != 0)
			{
				GMS_Gate.GetInstance().SetCardholderSignature( chID, signatureData, m_sourceOfAction );
			}
		}

		///<summary>
		///	Determine the given card is a Temporary Card.
		///</summary>
		///<param name="cardId">card ID of query</param>
		public bool IsTemporaryCard( CardUniqueID cardId )
		{
			return CardholderAndCardInfo.IsKindOfTemporary( cardId );
		}

		///<summary>
		///	check the operator has privilege to delete a given card
		///</summary>
		///<param name="cInfo">card Info of query</param>
		public eCardOperationResult CanDeleteCard( Solrovia.GMS_API.AccessControl.AccessCard.CardInfo cInfo )
		{
			if( !m_operatorPrivs.CanDeleteCard() ) return eCardOperationResult.NoRights;
			else if( cInfo == null ) return eCardOperationResult.Failed;
			else return eCardOperationResult.Success;
		}
		///<summary>
		///	check the operator has privilege to delete a given card
		///</summary>
		///<param name="cardID">a Card ID of query</param>
		public eCardOperationResult CanDeleteCard( CardUniqueID cardID )
		{
			CardInfo cInfo = GetCardInfo( cardID );
			if( cInfo == null ) return eCardOperationResult.Failed;
			return CanDeleteCard( cInfo );
		}
		///<summary>
		///	check the operator has privilege to reissue(make replacement) a given card
		///</summary>
		///<param name="cardID">a Card ID of query</param>
		public eCardOperationResult CanMakeReissued( CardUniqueID cardID )
		{
			if( !m_operatorPrivs.CanCreateCard() ) return eCardOperationResult.NoRights;

			return eCardOperationResult.Success;
		}
		///<summary>
		///	check the operator has privilege to make copy of a given card
		///</summary>
		///<param name="cardID">a Card ID of query</param>
		public eCardOperationResult CanMakeCopy( CardUniqueID cardID )
		{
			if( !m_operatorPrivs.CanCreateCard() ) return eCardOperationResult.NoRights;

			return eCardOperationResult.Success;
		}
		///<summary>
		///	check the operator has privilege to make a temparary card of a given card
		///</summary>
		///<param name="cardID">a Card ID of query</param>
		public eCardOperationResult CanMakeTemporary( CardUniqueID cardID )
		{
			if( !m_operatorPrivs.CanCreateCard() ) return eCardOperationResult.NoRights;

			CardInfo cInfo = GetCardInfo( cardID );
			if( cInfo == null ) return eCardOperationResult.Failed;
			if( cInfo.MasterCardID != null ) return eCardOperationResult.NoCodeDefined;//this is temporary card
			if( cInfo.TemporaryCardID != null ) return eCardOperationResult.NoCodeDefined;//already exist temporary card

			return eCardOperationResult.Success;
		}
		public eCardOperationResult CanReplaceCard( CardInfo cardInfo )
		{
			if( !m_operatorPrivs.CanCreateCard() ) return eCardOperationResult.NoRights;
			if( cardInfo.CardStatus.isReplaced() ) return eCardOperationResult.NoCodeDefined;

			return eCardOperationResult.Success;
		}

		///<summary>
		///	check the operator has privilege to delete a given cardholder
		///</summary>
		///<param name="CardholderID">a Cardholder ID of query</param>
		public eCardholderOperationResult CanDeleteCardholder( CardholderID cardholderID )
		{
			if( !m_operatorPrivs.CanDeleteCard() ) return eCardholderOperationResult.NoRights;

			return eCardholderOperationResult.Success;
		}
		///<summary>
		///	create a card info and cardholder info to be replaced
		///</summary>
		///<param name="cardInfoIN">the given(original) card info</param>
		///<param name="cardInfoOUT">the card info to be replaced</param>
		///<param name="cardholderInfo">the cardholder info to be replaced</param>
		///<exception cref="System.ApplicationException">
		///	this method definately throw Exception when
		///	cardInfoIN equals null
		///	the operator does not have privilege to create a card
		///	the given(original) card has already been replaced
		///</exception> 
		public void CreateReplacedCard( CardInfo cardInfoIN, out CardInfo cardInfoOUT, out CardholderInfo cardholderInfo )
		{
			if( CanReplaceCard( cardInfoIN ) != eCardOperationResult.Success ) throw new ApplicationException( "invalid operation" );

			cardInfoOUT = (CardInfo)cardInfoIN.Clone();
			cardInfoOUT.CardStatus = new CardStatusType( CardStatusType.tReservedStatusIDs.rstValid );
			cardInfoOUT.CardID.CardCode = CardUniqueID.MAX_CARD_CODE;
			cardInfoOUT.CardID.IssueNo = 0;
			cardInfoOUT.CardID.Facility = cardInfoIN.CardID.Facility;
			if( cardInfoOUT.ValidFrom.ToDateTime( true ).Date <= DateTime.Today ) cardInfoOUT.ValidFrom = new GmsDateTime( DateTime.Today );
			if( cardInfoOUT.ValidTill.ToDateTime( true ).Date <= DateTime.Today ) cardInfoOUT.ValidTill = new GmsDateTime( DateTime.Today );
			for( int i = 0; i < GmsDefine.gmsTEMPORARY_ACCESS_PASSPORT_COUNT; i ++ )
			{
				cardInfoOUT.Access.SetStartTempDate( i, new GmsDateTime( DateTime.Today ) );
				cardInfoOUT.Access.SetEndTempDate( i, new GmsDateTime( DateTime.Today ) );
			}
			cardInfoOUT.TemporaryCardID = null;
			cardInfoOUT.MasterCardID = null;
			cardholderInfo = GetCardholderInfo( new CardholderID( cardInfoIN.CardID ) );
		}
		///<summary>
		///	create a card info and cardholder info to be copied
		///</summary>
		///<param name="cardID">the given(original) card ID</param>
		///<param name="cardInfo">the card info to be copied</param>
		///<param name="cardholderInfo">the cardholder info to be copied</param>
		///<exception cref="System.ApplicationException">
		///	this method definately throw Exception when
		///	cardInfoIN equals null
		///	the operator does not have privilege to create a card
		///	the given card info is failure
		///</exception> 
		public void CreateSameCardAnotherCardholder( CardUniqueID cardID, out CardInfo cardInfo, out CardholderInfo cardholderInfo )
		{
			if( CanMakeCopy( cardID ) != eCardOperationResult.Success ) throw new ApplicationException( "invalid operation" );

			cardInfo = GetCardInfo( cardID );
			cardholderInfo = GetCardholderInfo( new CardholderID( cardID ) );
			cardInfo.CardStatus = new CardStatusType( CardStatusType.tReservedStatusIDs.rstValid );
			cardInfo.CardID.CardCode = CardUniqueID.MAX_CARD_CODE;
			cardInfo.CardID.IssueNo = cardID.IssueNo;
			cardInfo.CardID.Facility = cardID.Facility;
			if( cardInfo.ValidFrom.ToDateTime( true ).Date <= DateTime.Today ) cardInfo.ValidFrom = new GmsDateTime( DateTime.Today );
			if( cardInfo.ValidTill.ToDateTime( true ).Date <= DateTime.Today ) cardInfo.ValidTill = new GmsDateTime( DateTime.Today );
			for( int i = 0; i < GmsDefine.gmsTEMPORARY_ACCESS_PASSPORT_COUNT; i ++ )
			{
				cardInfo.Access.SetStartTempDate( i, new GmsDateTime( DateTime.Today ) );
				cardInfo.Access.SetEndTempDate( i, new GmsDateTime( DateTime.Today ) );
			}
			cardholderInfo.PersonalDetails.LastName = "";
            cardholderInfo.PersonalDetails.FirstName = "";
			cardholderInfo.PersonalDetails.MiddleName = "";
			cardholderInfo.PersonalDetails.DOB = null;
			cardholderInfo.PersonalDetails.PersonalID = "";
		}
		public void CreateNewCardSameCardholder( CardUniqueID cardID, out CardInfo cardInfo, out CardholderInfo cardholderInfo )
		{
			if( CanMakeReissued( cardID ) != eCardOperationResult.Success ) throw new ApplicationException( "invalid operation" );

			cardInfo = GetCardInfo( cardID );
			cardInfo.LinkedParent = cardID;
			cardInfo.CardStatus = new CardStatusType( CardStatusType.tReservedStatusIDs.rstValid );
			cardInfo.CardID.CardCode = CardUniqueID.MAX_CARD_CODE;
			cardInfo.CardID.IssueNo = cardID.IssueNo;
			cardInfo.CardID.Facility = cardID.Facility;
			if( cardInfo.ValidFrom.ToDateTime( true ).Date <= DateTime.Today ) cardInfo.ValidFrom = new GmsDateTime( DateTime.Today );
			if( cardInfo.ValidTill.ToDateTime( true ).Date <= DateTime.Today ) cardInfo.ValidTill = new GmsDateTime( DateTime.Today );
			for( int i = 0; i < GmsDefine.gmsTEMPORARY_ACCESS_PASSPORT_COUNT; i ++ )
			{
				cardInfo.Access.SetStartTempDate( i, new GmsDateTime( DateTime.Today ) );
				cardInfo.Access.SetEndTempDate( i, new GmsDateTime( DateTime.Today ) );
			}
			cardholderInfo = GetCardholderInfo( new CardholderID( cardID ) );
		}

		///<summary>
		///	create a temporary card info and cardholder info to be copied
		///</summary>
		///<param name="masterCardID">the given(master) card ID</param>
		///<param name="cardInfo">the card info to be copied</param>
		///<param name="cardholderInfo">the cardholder info to be copied</param>
		///<exception cref="System.ApplicationException">
		///	this method definately throw Exception when
		///	cardInfoIN equals null
		///	the operator does not have privilege to create a card
		///	the given card has already been temporary card
		///	the given card has not enough information for a temporary card
		///</exception> 
		public void CreateTemporaryCard( CardUniqueID masterCardID, out CardInfo cardInfo, out CardholderInfo cardholderInfo )
		{
			if( CanMakeTemporary( masterCardID ) != eCardOperationResult.Success ) throw new ApplicationException( "invalid operation" );

			cardInfo = GetCardInfo( masterCardID );
			cardInfo.CardID.CardCode = CardUniqueID.MAX_CARD_CODE;
			cardInfo.CardID.IssueNo = masterCardID.IssueNo;
			cardInfo.CardID.Facility = masterCardID.Facility;
			cardInfo.CardStatus = new CardStatusType( CardStatusType.tReservedStatusIDs.rstValid );
			cardholderInfo = GetCardholderInfo( new CardholderID( masterCardID ) );

			cardInfo.MasterCardID = masterCardID;
			DateTime now = DateTime.Today;
			cardInfo.ValidFrom = new GmsDateTime( now );
			cardInfo.ValidTill = new GmsDateTime( now );

			for(int i=0; i<GmsDefine.gmsTEMPORARY_ACCESS_PASSPORT_COUNT; i++)
			{
				if( cardInfo.Access.GetEndTempDate( i ) != null && cardInfo.Access.GetEndTempDate( i ).ToDateTime( true ).Date < now )//outdated
				{
					cardInfo.Access.SetStartTempDate( i, new GmsDateTime( (long)0 ) );
					cardInfo.Access.SetEndTempDate( i, new GmsDateTime( (long)0 ) );
					cardInfo.Access.SetTempGagPassport( i, new Passport() );
					cardInfo.Access.SetTempFagPassport( i, new Passport() );
				}
			}
			cardInfo.Access.DefragPassports();
			if( cardInfo.Access.GetTempCount() == 0 ) return;//nothing to be a temporary card
			//reset start date
			for(int i=0; i<GmsDefine.gmsTEMPORARY_ACCESS_PASSPORT_COUNT; i++)
			{
				if( cardInfo.Access.GetStartTempDate( i ) != null && cardInfo.Access.GetStartTempDate( i ).ToDateTime( true ).Date < now )//outdated
				{
					cardInfo.Access.SetStartTempDate( i, new GmsDateTime( now ) );
				}
			}
			//reset the permanent access rights that have the temorary invalid capability flag
			for(int i=0; i<GmsDefine.gmsHARDWARE_GLOBAL_AREA_MAX; i++)
			{
				if( cardInfo.Access.GetGagPassport( i ).AccessColor == ItemColorType.tGreen ) cardInfo.Access.SetGagPassport( i, new Passport() );
				if( cardInfo.Access.GetFagPassport( i ).AccessColor == ItemColorType.tGreen ) cardInfo.Access.SetFagPassport( i, new Passport() );
			}
			//reset the temporary rights that have invalid flag
			for(int i=0; i<GmsDefine.gmsTEMPORARY_ACCESS_PASSPORT_COUNT; i++)
			{
				if( cardInfo.Access.GetTempGagPassport( i ).AccessColor == ItemColorType.tGreen ) cardInfo.Access.SetTempGagPassport( i, new Passport() );
				if( cardInfo.Access.GetTempFagPassport( i ).AccessColor == ItemColorType.tGreen ) cardInfo.Access.SetTempFagPassport( i, new Passport() );
			}
			cardInfo.Access.DefragPassports();
		}

		///<summary>
		///	create a new card info
		///</summary>
		///<return>new card info with default values</return>
		public CardInfo CreateNewCardInfo()
		{
			CardInfo ci = new CardInfo();

			//this code use DefaultUserType attribute in configuration file.
			int UserTypeID = 15;
			string spValue;
			spValue = ConfigurationManager.AppSettings["DefaultUserType"];
			if( spValue != null && spValue != "" )
			{
				try
				{
					UserTypeID = Convert.ToInt16(spValue);
				}
				catch (Exception) {}
			}
			NamedID na = new NamedID( NamedIDType.NamedIDTypeAccessRight, UserTypeID );
			NamedIDManager nm = new NamedIDManager();
			if ( !nm.Resolve( ref na ) || na.Name == "" )
			{
				ci.UserType = new NamedID( NamedIDType.NamedIDTypeAccessRight, 0 );
			}
			else ci.UserType = na;

			//this code use DefaultCardType attribute in configuration file.
			int CardTypeID = 0;
			spValue = ConfigurationManager.AppSettings["DefaultCardType"];
			if( spValue != null && spValue != "" )
			{
				try
				{
					CardTypeID = Convert.ToInt16(spValue);
				}
				catch (Exception) {}
			}
			na = new NamedID( NamedIDType.NamedIDTypeCardType, CardTypeID );
			if ( !nm.Resolve( ref na ) || na.Name == "" )
			{
				ci.CardType = new NamedID( NamedIDType.NamedIDTypeCardType, 0 );
			}
			else ci.CardType = na;

			ci.ValidFrom = new GmsDateTime( DateTime.Today );
			ci.ValidTill = new GmsDateTime( DateTime.Today+new TimeSpan( 365,0,0,0,0 ) );
			return ci;
		}
		///<summary>
		///	create a new Cardholder info
		///</summary>
		///<return>new Cardholder info with default values</return>
		public CardholderInfo CreateNewCardholder()
		{
			return new CardholderInfo();
		}
	#endregion	// Public method
	}
}
