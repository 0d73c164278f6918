-- Procedures of the English groups import (FImportar_Grupos_DUI through MComun).
-- Inside a procedure a parameter shadows a column of the same name, so columns
-- are always qualified with their table or alias.

DELIMITER //

-- Empties the groups staging table. 1 ok, -1 failure.
CREATE OR REPLACE PROCEDURE Elimina_Datos_Grupos_DUI()
BEGIN
  DECLARE EXIT HANDLER FOR SQLEXCEPTION SELECT -1 AS resultado;
  DELETE FROM GRUPOS_DUI;
  SELECT 1 AS resultado;
END //

-- Derives the staged groups' school year ('YY-YY' as 'YYYY-YYYY') and period.
-- 1 ok, -1 failure, 0 when GRUPOS_DUI is empty.
CREATE OR REPLACE PROCEDURE Actualizar_GRUPOS_DUI()
BEGIN
  DECLARE EXIT HANDLER FOR SQLEXCEPTION SELECT -1 AS resultado;
  IF NOT EXISTS (SELECT 1 FROM GRUPOS_DUI) THEN
    SELECT 0 AS resultado;
  ELSE
    UPDATE GRUPOS_DUI g
       SET g.clave_ciclo_escolar = Ciclo_Escolar_DUI(g.cic_esc),
           g.periodo = UPPER(TRIM(g.per_imp));
    SELECT 1 AS resultado;
  END IF;
END //

-- 1: the staged groups; 2: the career key of the English subjects.
CREATE OR REPLACE PROCEDURE Consulta_GRUPOS_DUI()
BEGIN
  SELECT g.id, COALESCE(g.cve_salon, '') AS cve_salon, COALESCE(g.horario, '') AS horario,
         COALESCE(g.cve_gpo, '') AS cve_gpo, COALESCE(g.cve_maes, '0') AS cve_maes,
         COALESCE(g.capacidad, 0) AS capacidad, g.cve_mat
    FROM GRUPOS_DUI g
   ORDER BY g.id;
  SELECT f.clave_carrera_ingles AS clave_carrera_materia FROM facultad f;
END //

-- Deletes the English groups (clave_carrera_materia = the faculty's English key)
-- of one term from the schedule. Returns how many; -2 on failure.
CREATE OR REPLACE PROCEDURE Elimina_Ingles_ProfesoresMateriasHorario2(IN ciclo CHAR(9), IN periodo CHAR(2))
BEGIN
  DECLARE EXIT HANDLER FOR SQLEXCEPTION SELECT -2 AS resultado;
  DELETE FROM ProfesoresMateriasHorario
   WHERE ProfesoresMateriasHorario.clave_ciclo_escolar = ciclo
     AND ProfesoresMateriasHorario.periodo = periodo
     AND ProfesoresMateriasHorario.clave_carrera_materia IN (SELECT f.clave_carrera_ingles FROM facultad f);
  SELECT ROW_COUNT() AS eliminados;
END //

-- Stores one schedule row, then its room when the room is new (a failed schedule
-- row adds no room). 1 ok, -1 failure.
CREATE OR REPLACE PROCEDURE Inserta_ProfesoresMateriasHorario2(
  IN rpe_profesor INT, IN clave_materia INT, IN clave_grupo CHAR(3), IN clave_ciclo_escolar CHAR(9),
  IN periodo CHAR(2), IN clave_salon VARCHAR(10), IN dias VARCHAR(7), IN hora_inicio DECIMAL(4,2),
  IN hora_final DECIMAL(4,2), IN clave_materia_estatus INT, IN clave_carrera_materia VARCHAR(3),
  IN capacidad INT, IN clave_paquete VARCHAR(3), IN capacidad_intermedia INT,
  IN id_motivo_disponibilidad INT, IN rpe_profesor_sustituye INT, IN nombre_salon VARCHAR(50),
  IN ubicacion VARCHAR(50), IN firma INT)
BEGIN
  DECLARE EXIT HANDLER FOR SQLEXCEPTION SELECT -1 AS resultado;

  INSERT INTO ProfesoresMateriasHorario (rpe_profesor, clave_materia, clave_grupo, clave_ciclo_escolar,
                                         periodo, clave_salon, dias, hora_inicio, hora_final,
                                         clave_materia_estatus, clave_carrera_materia, capacidad,
                                         clave_paquete, capacidad_intermedia, id_motivo_disponibilidad,
                                         rpe_profesor_sustituye, firma)
  VALUES (rpe_profesor, clave_materia, clave_grupo, clave_ciclo_escolar,
          periodo, clave_salon, dias, hora_inicio, hora_final,
          clave_materia_estatus, clave_carrera_materia, capacidad,
          clave_paquete, capacidad_intermedia, id_motivo_disponibilidad,
          rpe_profesor_sustituye, firma);

  IF NOT EXISTS (SELECT 1 FROM Salones s WHERE s.clave_salon = clave_salon) THEN
    INSERT INTO Salones (clave_salon, nombre_salon, ubicacion)
    VALUES (clave_salon, nombre_salon, ubicacion);
  END IF;
  SELECT 1 AS resultado;
END //

DELIMITER ;
