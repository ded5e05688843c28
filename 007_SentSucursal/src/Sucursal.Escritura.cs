using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data;
using System.Data.SqlClient;
namespace SentSucursal
{

	public partial class Sucursal
	{

		public bool Insertar(string numSucursal, string desSucursal, long codZona, string direccion, string telefono, string numPatronal, string numPatronalIps, int tipo, long codLocalidad, long codDistrito, string codigoActividad, string codigoDpto, long codUsuario, long codEmpresa)
		{
			ser.Abrir(ref sqlc);
			myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarSucursal");
			cmd.Connection = sqlc;
			cmd.Transaction = myTrans;
			try
			{
				// The new key is the highest CODSUCURSAL of the whole table plus 1; NUMSUCURSAL is
				// the user's own code.
				sql = "DECLARE @CODIGO AS NUMERIC(18) " +
					"SET @CODIGO = (SELECT ISNULL(MAX(CODSUCURSAL), 0) + 1 FROM SUCURSAL) " +
					"INSERT INTO SUCURSAL(CODSUCURSAL, NUMSUCURSAL, DESSUCURSAL, CODZONA, DIRECCION, TELEFONO, NUMPATRONAL, NUMPATRONALIPS, TIPO, CODLOCALIDAD, CODDISTRITO, CODIGOACTIVIDAD, CODIGODPTO, CODUSUARIO, CODEMPRESA, FECGRA) " +
					"VALUES(@CODIGO, @NUMSUCURSAL, @DESSUCURSAL, @CODZONA, @DIRECCION, @TELEFONO, @NUMPATRONAL, @NUMPATRONALIPS, @TIPO, @CODLOCALIDAD, @CODDISTRITO, @CODIGOACTIVIDAD, @CODIGODPTO, @CODUSUARIO, @CODEMPRESA, GETDATE())";
				Parametros(numSucursal, desSucursal, codZona, direccion, telefono, numPatronal, numPatronalIps, tipo, codLocalidad, codDistrito, codigoActividad, codigoDpto, codUsuario);
				cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa);
				cmd.CommandText = sql;
				cmd.ExecuteNonQuery();
				auditoria.InsertarTabla("Sucursal", numSucursal, desSucursal, 1, 0, 0, codUsuario, codEmpresa, cmd);
				myTrans.Commit();
				return true;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Deshacer("InsertarSucursal");
				ProjectData.ClearProjectError();
				return false;
			}
			finally
			{
				cmd.Parameters.Clear();
				ser.Cerrar(ref sqlc);
			}
		}

		public bool Modificar(long codigo, string numSucursal, string desSucursal, long codZona, string direccion, string telefono, string numPatronal, string numPatronalIps, int tipo, long codLocalidad, long codDistrito, string codigoActividad, string codigoDpto, long codUsuario, long codEmpresa)
		{
			ser.Abrir(ref sqlc);
			myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarSucursal");
			cmd.Connection = sqlc;
			cmd.Transaction = myTrans;
			try
			{
				// The row is chosen by its key; NUMSUCURSAL and CODEMPRESA stay as they were.
				sql = "UPDATE SUCURSAL SET DESSUCURSAL = @DESSUCURSAL, CODZONA = @CODZONA, DIRECCION = @DIRECCION, TELEFONO = @TELEFONO, NUMPATRONAL = @NUMPATRONAL, NUMPATRONALIPS = @NUMPATRONALIPS, TIPO = @TIPO, CODLOCALIDAD = @CODLOCALIDAD, CODDISTRITO = @CODDISTRITO, CODIGOACTIVIDAD = @CODIGOACTIVIDAD, CODIGODPTO = @CODIGODPTO, CODUSUARIO = @CODUSUARIO, FECGRA = GETDATE() " +
					"WHERE CODSUCURSAL = @CODSUCURSAL";
				Parametros(numSucursal, desSucursal, codZona, direccion, telefono, numPatronal, numPatronalIps, tipo, codLocalidad, codDistrito, codigoActividad, codigoDpto, codUsuario);
				cmd.Parameters.AddWithValue("@CODSUCURSAL", codigo);
				cmd.CommandText = sql;
				cmd.ExecuteNonQuery();
				auditoria.InsertarTabla("Sucursal", numSucursal, desSucursal, 0, 1, 0, codUsuario, codEmpresa, cmd);
				myTrans.Commit();
				return true;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Deshacer("ModificarSucursal");
				ProjectData.ClearProjectError();
				return false;
			}
			finally
			{
				cmd.Parameters.Clear();
				ser.Cerrar(ref sqlc);
			}
		}

		public bool Eliminar(long codigo, string numSucursal, string desSucursal, long codUsuario, long codEmpresa)
		{
			ser.Abrir(ref sqlc);
			myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarSucursal");
			cmd.Connection = sqlc;
			cmd.Transaction = myTrans;
			try
			{
				sql = "DELETE FROM SUCURSAL WHERE CODSUCURSAL = @CODSUCURSAL";
				cmd.Parameters.Clear();
				cmd.Parameters.AddWithValue("@CODSUCURSAL", codigo);
				cmd.CommandText = sql;
				cmd.ExecuteNonQuery();
				auditoria.InsertarTabla("Sucursal", numSucursal, desSucursal, 0, 0, 1, codUsuario, codEmpresa, cmd);
				myTrans.Commit();
				return true;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Deshacer("EliminarSucursal");
				ProjectData.ClearProjectError();
				return false;
			}
			finally
			{
				cmd.Parameters.Clear();
				ser.Cerrar(ref sqlc);
			}
		}

		private void Parametros(string numSucursal, string desSucursal, long codZona, string direccion, string telefono, string numPatronal, string numPatronalIps, int tipo, long codLocalidad, long codDistrito, string codigoActividad, string codigoDpto, long codUsuario)
		{
			// The shared command still holds the previous call's parameters, and a null value is
			// not sent at all, so null text goes as an empty string.
			cmd.Parameters.Clear();
			cmd.Parameters.AddWithValue("@NUMSUCURSAL", numSucursal ?? "");
			cmd.Parameters.AddWithValue("@DESSUCURSAL", desSucursal ?? "");
			cmd.Parameters.AddWithValue("@CODZONA", codZona);
			cmd.Parameters.AddWithValue("@DIRECCION", direccion ?? "");
			cmd.Parameters.AddWithValue("@TELEFONO", telefono ?? "");
			cmd.Parameters.AddWithValue("@NUMPATRONAL", numPatronal ?? "");
			cmd.Parameters.AddWithValue("@NUMPATRONALIPS", numPatronalIps ?? "");
			cmd.Parameters.AddWithValue("@TIPO", tipo);
			cmd.Parameters.AddWithValue("@CODLOCALIDAD", codLocalidad);
			cmd.Parameters.AddWithValue("@CODDISTRITO", codDistrito);
			cmd.Parameters.AddWithValue("@CODIGOACTIVIDAD", codigoActividad ?? "");
			cmd.Parameters.AddWithValue("@CODIGODPTO", codigoDpto ?? "");
			cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario);
		}

		private void Deshacer(string transaccion)
		{
			// The name given to BeginTransaction undoes the whole transaction.
			try
			{
				myTrans.Rollback(transaccion);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
		}
	}
}
