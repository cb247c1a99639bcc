using System;
using System.Security.Cryptography;
using System.Text;

namespace DravoVia.ProWatch.PWCommon
{
    public class PWHashAndSalt
    {
        string Salt;
        byte[] PWHash;
        string PWHashString;
        private bool _Error;
        private string _ErrorMessage;

        public PWHashAndSalt()
        {
            this.Salt = "";
            this.PWHash = null;
            _Error = false;
            _ErrorMessage = "";
        }

        public string HashString
        {
            get
            {
                return this.PWHashString;
            }
        }

        public byte[] Hash
        {
            get
            {
                return this.PWHash;
            }
        }

        public string ErrorMessage
        {
            get
            {
                return _ErrorMessage;
            }
        }

        public bool Error
        {
            get
            {
                return _Error;
            }
        }

        public byte[] ComputeHash(string input)
        {
            if (input.Length > 0)
            {
                // We are passed a clear text password for which we need to create a new salt and compute an SALTED hash which is stored in the DB
                Guid gSalt = new Guid();
                gSalt = Guid.NewGuid();
                this.Salt = gSalt.ToString();
                this.PWHash = ComputeHash(input, gSalt.ToString());
            }
            return this.PWHash;
        }

        //Can't compute hash unless we know the salt associated with the clear text password
        public byte[] ComputeHash(string input, string salt)
        {
            this.PWHash = null;

            if ((input != null) && (salt != null) && (input.Length > 0) && (salt.Length > 0))
            {
                // We are passed the clear text password and the salt
                input = input + salt;

                this.PWHash = GetSHA512Hash(input);
                if (this.PWHash != null)
                {
                    // go ahead and create the hashStr at this point also for variable PWHashString (variable for consumer to use)
                    StringBuilder sb = new StringBuilder();
                    for (int i = 0; i < this.PWHash.Length; i++)
                    {
                        sb.Append(this.PWHash[i].ToString("x2"));
                    }
                    this.PWHashString = sb.ToString();
                }
            }
            return this.PWHash;
        }

         private byte[] GetSHA512Hash(string input)
        {
            byte[] hashBytes = null;
            try
            {
                using (SHA512 sha512hash = SHA512.Create())
                {
                    Byte[] dataBytes = Encoding.Unicode.GetBytes(input);
                    hashBytes = sha512hash.ComputeHash(dataBytes);
                }
            }
            catch (Exception e)
            {
                _Error = true;
                _ErrorMessage = e.Message;
            }
            return hashBytes;
        }
    }
}
