-- Procedures of the DUI grades import (FSeleccionaIndividual_Todos,
-- Importar_DUI_Service and MComun), plus Verificar_Ciclos_Existentes, which the
-- groups import uses too.
-- Inside a procedure a parameter shadows a column of the same name, so columns
-- are always qualified with their table or alias.

DELIMITER //

-- 'YY-YY' from the DUI as 'YYYY-YYYY' (other text is kept as it is).
CREATE OR REPLACE FUNCTION Ciclo_Escolar_DUI(cic_esc VARCHAR(10)) RETURNS VARCHAR(9)
  DETERMINISTIC NO SQL
BEGIN
  RETURN CASE WHEN TRIM(cic_esc) LIKE '__-__'
              THEN CONCAT('20', LEFT(TRIM(cic_esc), 2), '-20', RIGHT(TRIM(cic_esc), 2))
              ELSE LEFT(TRIM(cic_esc), 9) END;
END //

-- The careers for the career picker.
CREATE OR REPLACE PROCEDURE Listado_Carreras()
BEGIN
  SELECT c.clave_carrera, c.Nombrecarrera
    FROM Carreras c
   ORDER BY c.clave_carrera;
END //

-- Students with an active career in clave_carrera ('': in any career).
CREATE OR REPLACE PROCEDURE Consulta_Alumnos_Kardex_DUI(IN clave_carrera VARCHAR(3))
BEGIN
  SELECT DISTINCT ac.clave_unica
    FROM Alumnos_Carreras ac
   WHERE ac.activo = 1
     AND (COALESCE(TRIM(clave_carrera), '') = '' OR ac.clave_carrera = TRIM(clave_carrera))
   ORDER BY ac.clave_unica;
END //

-- Empties staged DUI rows: of student cveUnica (0: any), of school year
-- claveCicloEscolar ('XXXX-XXXX': any), of students whose active career is
-- carrera ('0': any). 1 ok, -1 failure.
CREATE OR REPLACE PROCEDURE Elimina_Datos_Kardex_DUI2(IN cveUnica INT, IN claveCicloEscolar CHAR(9), IN carrera CHAR(3))
BEGIN
  DECLARE EXIT HANDLER FOR SQLEXCEPTION SELECT -1 AS resultado;

  DELETE FROM Kardex_DUI
   WHERE (COALESCE(cveUnica, 0) = 0 OR Kardex_DUI.cve_unica = cveUnica)
     AND (COALESCE(claveCicloEscolar, 'XXXX-XXXX') = 'XXXX-XXXX'
          OR COALESCE(Kardex_DUI.clave_ciclo_escolar, Ciclo_Escolar_DUI(Kardex_DUI.cic_esc)) = claveCicloEscolar)
     AND (COALESCE(TRIM(carrera), '') IN ('', '0')
          OR EXISTS (SELECT 1 FROM Alumnos_Carreras ac
                      WHERE ac.clave_unica = Kardex_DUI.cve_unica
                        AND ac.activo = 1
                        AND ac.clave_carrera = TRIM(carrera)));
  SELECT 1 AS resultado;
END //

-- Derives the staged rows' values: school year, exam type
-- (OR/ORD 1 ordinario, EX/EXT 2 extraordinario, TS/TIT 3 título, ES/ESP 9
-- especial, anything else, EA included, 1), modality 1 and attendance 1 when
-- missing. Returns 1.
CREATE OR REPLACE PROCEDURE Actualizar_KARDEX_DUI()
BEGIN
  UPDATE Kardex_DUI d
     SET d.clave_ciclo_escolar = Ciclo_Escolar_DUI(d.cic_esc),
         d.clave_tipo_examen = CASE UPPER(TRIM(d.tipo_exam))
                                 WHEN 'OR' THEN 1 WHEN 'ORD' THEN 1
                                 WHEN 'EX' THEN 2 WHEN 'EXT' THEN 2
                                 WHEN 'TS' THEN 3 WHEN 'TIT' THEN 3
                                 WHEN 'ES' THEN 9 WHEN 'ESP' THEN 9
                                 ELSE 1 END,
         d.id_modalidad_sd = COALESCE(d.id_modalidad_sd, 1),
         d.asistencia = COALESCE(d.asistencia, 1);
  SELECT 1 AS resultado;
END //

-- 1 when every staged subject state is 'A' (aprobada) or 'R' (reprobada), else 0.
CREATE OR REPLACE PROCEDURE Valida_Informacion_Kardex_DUI()
BEGIN
  SELECT CASE WHEN EXISTS (SELECT 1 FROM Kardex_DUI d
                            WHERE d.edo_mat IS NULL OR UPPER(d.edo_mat) NOT IN ('A', 'R'))
              THEN 0 ELSE 1 END AS resultado;
END //

-- Blank or non-numeric staged RPEs become '0'. Ends with the UPDATE, so the
-- caller gets its row count.
CREATE OR REPLACE PROCEDURE Actualiza_DUI_RPES_que_NO_Validos()
BEGIN
  UPDATE Kardex_DUI d
     SET d.rpe_sinod = '0'
   WHERE d.rpe_sinod IS NULL OR TRIM(d.rpe_sinod) NOT REGEXP '^[0-9]+$';
END //

-- Staged RPEs missing from Profesores, of student claveUnica (0: all); a single
-- -1 when there are none.
CREATE OR REPLACE PROCEDURE Consulta_RPES_que_NO_Existen(IN claveUnica INT)
BEGIN
  IF EXISTS (SELECT 1 FROM Kardex_DUI d
              WHERE (COALESCE(claveUnica, 0) = 0 OR d.cve_unica = claveUnica)
                AND TRIM(d.rpe_sinod) REGEXP '^[0-9]+$'
                AND NOT EXISTS (SELECT 1 FROM Profesores p
                                 WHERE p.rpe_profesor = CAST(TRIM(d.rpe_sinod) AS INTEGER))) THEN
    SELECT DISTINCT CAST(TRIM(d.rpe_sinod) AS INTEGER) AS rpe_sinod
      FROM Kardex_DUI d
     WHERE (COALESCE(claveUnica, 0) = 0 OR d.cve_unica = claveUnica)
       AND TRIM(d.rpe_sinod) REGEXP '^[0-9]+$'
       AND NOT EXISTS (SELECT 1 FROM Profesores p
                        WHERE p.rpe_profesor = CAST(TRIM(d.rpe_sinod) AS INTEGER))
     ORDER BY 1;
  ELSE
    SELECT -1 AS rpe_sinod;
  END IF;
END //

-- Staged RPEs missing from Profesores become '0' (the unknown teacher). Ends
-- with the UPDATE, so the caller gets its row count.
CREATE OR REPLACE PROCEDURE Actualiza_RPES_que_NO_Encontrados()
BEGIN
  UPDATE Kardex_DUI d
     SET d.rpe_sinod = '0'
   WHERE TRIM(d.rpe_sinod) REGEXP '^[0-9]+$'
     AND NOT EXISTS (SELECT 1 FROM Profesores p
                      WHERE p.rpe_profesor = CAST(TRIM(d.rpe_sinod) AS INTEGER));
END //

-- Staged school years (Kardex_DUI and GRUPOS_DUI) missing from Ciclos_escolares,
-- one a row; a single '-1' when there are none.
CREATE OR REPLACE PROCEDURE Verificar_Ciclos_Existentes()
BEGIN
  IF EXISTS (SELECT 1
               FROM (SELECT d.clave_ciclo_escolar AS ciclo FROM Kardex_DUI d
                     UNION
                     SELECT g.clave_ciclo_escolar FROM GRUPOS_DUI g) x
              WHERE x.ciclo IS NOT NULL
                AND x.ciclo NOT IN (SELECT c.clave_ciclo_escolar FROM Ciclos_escolares c)) THEN
    SELECT x.ciclo
      FROM (SELECT d.clave_ciclo_escolar AS ciclo FROM Kardex_DUI d
            UNION
            SELECT g.clave_ciclo_escolar FROM GRUPOS_DUI g) x
     WHERE x.ciclo IS NOT NULL
       AND x.ciclo NOT IN (SELECT c.clave_ciclo_escolar FROM Ciclos_escolares c)
     ORDER BY x.ciclo;
  ELSE
    SELECT '-1' AS ciclo;
  END IF;
END //

-- Shared body of Elimina_Ingles_Kardex_x_claveunica3 (p_clave_unica <> 0: that
-- student's staged rows, every term) and Elimina_Ingles_Kardex_x_Ciclo
-- (p_clave_unica = 0: the staged rows of term p_ciclo/p_periodo). Staged rows of
-- students without an active career are deleted. Seven result sets:
--   0 the staged rows left (a single -1: none were staged; -2: the delete failed,
--     and then nothing else follows), 1 the same rows for the import, 2 the
--     students, 3 their career/plan history, 4 the equivalences of their careers,
--     5 their English kardex rows (of the term only, in the term version),
--     6 1 when students without an active career were dropped, else 0.
-- "The students" are those staged in scope before the drop.
CREATE OR REPLACE PROCEDURE Datos_Ingles_Kardex_DUI(IN p_clave_unica INT, IN p_ciclo VARCHAR(9), IN p_periodo CHAR(2))
proc: BEGIN
  DECLARE v_error INT DEFAULT 0;
  DECLARE v_eliminados INT DEFAULT 0;

  DROP TEMPORARY TABLE IF EXISTS tmp_alumnos_dui;
  CREATE TEMPORARY TABLE tmp_alumnos_dui (clave_unica INT NOT NULL PRIMARY KEY);
  INSERT INTO tmp_alumnos_dui (clave_unica)
    SELECT DISTINCT d.cve_unica
      FROM Kardex_DUI d
     WHERE (p_clave_unica <> 0 AND d.cve_unica = p_clave_unica)
        OR (p_clave_unica = 0 AND d.clave_ciclo_escolar = p_ciclo AND d.per_imp = p_periodo);

  IF NOT EXISTS (SELECT 1 FROM tmp_alumnos_dui) THEN
    DROP TEMPORARY TABLE tmp_alumnos_dui;
    SELECT -1 AS resultado;
    LEAVE proc;
  END IF;

  -- Drop the staged rows of students without an active career.
  BEGIN
    DECLARE CONTINUE HANDLER FOR SQLEXCEPTION SET v_error = 1;
    DELETE FROM Kardex_DUI
     WHERE ((p_clave_unica <> 0 AND Kardex_DUI.cve_unica = p_clave_unica)
            OR (p_clave_unica = 0 AND Kardex_DUI.clave_ciclo_escolar = p_ciclo AND Kardex_DUI.per_imp = p_periodo))
       AND NOT EXISTS (SELECT 1 FROM Alumnos_Carreras ac
                        WHERE ac.clave_unica = Kardex_DUI.cve_unica AND ac.activo = 1);
    SET v_eliminados = ROW_COUNT();
  END;

  IF v_error = 1 THEN
    DROP TEMPORARY TABLE IF EXISTS tmp_alumnos_dui;
    SELECT -2 AS resultado;
    LEAVE proc;
  END IF;

  -- 0
  SELECT d.cve_unica AS clave_unica, d.cve_mat AS clave_materia, d.clave_ciclo_escolar, d.per_imp AS periodo
    FROM Kardex_DUI d
   WHERE (p_clave_unica <> 0 AND d.cve_unica = p_clave_unica)
      OR (p_clave_unica = 0 AND d.clave_ciclo_escolar = p_ciclo AND d.per_imp = p_periodo)
   ORDER BY d.cve_unica, d.clave_ciclo_escolar, d.per_imp, d.cve_mat;

  -- 1
  SELECT CAST(d.cve_unica AS CHAR) AS cve_unica, d.cve_mat, d.clave_ciclo_escolar, d.per_imp,
         d.clave_tipo_examen, d.edo_mat, COALESCE(d.cve_gpo, '') AS cve_gpo, d.id_modalidad_sd,
         COALESCE(d.oportunid, '') AS oportunid, d.calif_fin, d.asistencia,
         COALESCE(d.rpe_sinod, '0') AS rpe_sinod, COALESCE(d.num_acta, '') AS num_acta, d.fecha_acta
    FROM Kardex_DUI d
   WHERE (p_clave_unica <> 0 AND d.cve_unica = p_clave_unica)
      OR (p_clave_unica = 0 AND d.clave_ciclo_escolar = p_ciclo AND d.per_imp = p_periodo)
   ORDER BY d.cve_unica, d.clave_ciclo_escolar, d.per_imp, d.cve_mat;

  -- 2
  SELECT a.clave_unica, a.nombre, a.apellido_paterno, a.apellido_materno
    FROM Alumnos a
    JOIN tmp_alumnos_dui t ON t.clave_unica = a.clave_unica
   ORDER BY a.clave_unica;

  -- 3
  SELECT ac.clave_unica, ac.clave_carrera, ac.clave_plan_estudios, ac.generacion,
         COALESCE(c.grado, '') AS grado, ac.ciclo, ac.periodo, ac.tipo_ingreso, ac.activo
    FROM Alumnos_Carreras ac
    JOIN tmp_alumnos_dui t ON t.clave_unica = ac.clave_unica
    LEFT JOIN Carreras c ON c.clave_carrera = ac.clave_carrera
   ORDER BY ac.clave_unica, ac.ciclo, FIELD(ac.periodo, 'S1', 'IV', 'S2', 'VE');

  -- 4
  SELECT CAST(r.clave_materia_plan AS DECIMAL(10,0)) AS clave_materia_plan,
         CAST(r.clave_plan_revalidacion AS DECIMAL(10,0)) AS clave_plan_revalidacion,
         CAST(r.clave_plan_estudios AS DECIMAL(10,0)) AS clave_plan_estudios,
         CAST(r.clave_materia_revalidacion AS DECIMAL(10,0)) AS clave_materia_revalidacion,
         r.clave_carrera
    FROM Revalidaciones_Materias r
   WHERE r.clave_carrera IN (SELECT ac.clave_carrera
                               FROM Alumnos_Carreras ac
                               JOIN tmp_alumnos_dui t ON t.clave_unica = ac.clave_unica);

  -- 5
  SELECT k.clave_unica, k.clave_materia, k.clave_ciclo_escolar, k.periodo, k.clave_tipo_examen,
         k.estado_materia, k.clave_grupo, k.id_modalidad_sd, k.activo, k.cve_carrera,
         k.cve_plan_estudios, k.generacion, k.calificacion, k.id_tipo_modalidad
    FROM Kardex k
    JOIN tmp_alumnos_dui t ON t.clave_unica = k.clave_unica
    JOIN Materias m ON m.clave_materia = k.clave_materia
    JOIN facultad f ON f.clave_carrera_ingles = m.clave_carrera_materia
   WHERE p_clave_unica <> 0 OR (k.clave_ciclo_escolar = p_ciclo AND k.periodo = p_periodo)
   ORDER BY k.clave_unica, k.clave_ciclo_escolar, FIELD(k.periodo, 'S1', 'IV', 'S2', 'VE'), k.clave_materia;

  -- 6
  SELECT CASE WHEN v_eliminados > 0 THEN 1 ELSE 0 END AS sin_carrera_activa;

  DROP TEMPORARY TABLE tmp_alumnos_dui;
END //

-- One student's staged rows against the kardex; see Datos_Ingles_Kardex_DUI.
CREATE OR REPLACE PROCEDURE Elimina_Ingles_Kardex_x_claveunica3(IN clave_unica INT)
BEGIN
  CALL Datos_Ingles_Kardex_DUI(COALESCE(clave_unica, 0), NULL, NULL);
END //

-- One term's staged rows against the kardex; see Datos_Ingles_Kardex_DUI.
CREATE OR REPLACE PROCEDURE Elimina_Ingles_Kardex_x_Ciclo(IN ciclo CHAR(9), IN periodo CHAR(2))
BEGIN
  CALL Datos_Ingles_Kardex_DUI(0, ciclo, periodo);
END //

-- The student's career/plan history, oldest first (periods in the order S1, IV,
-- S2, VE).
CREATE OR REPLACE PROCEDURE Consulta_Datos_Cambio_Carrera_Plan(IN clave_unica INT)
BEGIN
  SELECT ac.clave_carrera, ac.clave_plan_estudios, ac.generacion, COALESCE(c.grado, '') AS grado,
         ac.ciclo, ac.periodo, ac.tipo_ingreso, ac.activo
    FROM Alumnos_Carreras ac
    LEFT JOIN Carreras c ON c.clave_carrera = ac.clave_carrera
   WHERE ac.clave_unica = clave_unica
   ORDER BY ac.ciclo, FIELD(ac.periodo, 'S1', 'IV', 'S2', 'VE');
END //

-- Deletes the matching kardex row(s); returns how many.
CREATE OR REPLACE PROCEDURE Eliminar_Materias_Kardex_x_Clave_Unica(
  IN clave_unica INT, IN clave_materia INT, IN clave_ciclo_escolar VARCHAR(9), IN periodo CHAR(2),
  IN clave_carrera VARCHAR(3), IN clave_tipo_examen INT, IN clave_plan_estudios INT)
BEGIN
  DELETE FROM Kardex
   WHERE Kardex.clave_unica = clave_unica
     AND Kardex.clave_materia = clave_materia
     AND Kardex.clave_ciclo_escolar = clave_ciclo_escolar
     AND Kardex.periodo = periodo
     AND Kardex.cve_carrera = clave_carrera
     AND Kardex.clave_tipo_examen = clave_tipo_examen
     AND Kardex.cve_plan_estudios = clave_plan_estudios;
  SELECT ROW_COUNT() AS eliminados;
END //

-- Inserts a subject into the kardex, or updates the row with the same student,
-- subject, cycle, period, exam type, career and plan. 1 ok, -1 failure.
CREATE OR REPLACE PROCEDURE Inserta_kardex_para_dui3(
  IN clave_unica INT, IN ciclo CHAR(9), IN periodo CHAR(2), IN clave_grupo CHAR(3),
  IN clave_materia INT, IN tipo_examen INT, IN num_asistencias INT, IN calif CHAR(4),
  IN edo_materia CHAR(1), IN rpe_profesor INT, IN numero_acta CHAR(6), IN fecha_acta DATETIME,
  IN num_oportunidad INT, IN modifico CHAR(50), IN fecha_modificacion DATETIME,
  IN tipo_modalidad INT, IN carrera CHAR(3), IN plan INT, IN activo INT, IN generacion INT,
  IN caso_EA INT, IN id_modalidad_sd INT)
BEGIN
  DECLARE EXIT HANDLER FOR SQLEXCEPTION SELECT -1 AS resultado;

  IF EXISTS (SELECT 1 FROM Kardex k
              WHERE k.clave_unica = clave_unica AND k.clave_materia = clave_materia
                AND k.clave_ciclo_escolar = ciclo AND k.periodo = periodo
                AND k.clave_tipo_examen = tipo_examen
                AND k.cve_carrera = carrera AND k.cve_plan_estudios = plan) THEN
    UPDATE Kardex k
       SET k.estado_materia = edo_materia,
           k.clave_grupo = clave_grupo,
           k.id_modalidad_sd = id_modalidad_sd,
           k.activo = activo,
           k.generacion = generacion,
           k.calificacion = calif,
           k.id_tipo_modalidad = tipo_modalidad,
           k.num_asistencias = num_asistencias,
           k.rpe_profesor = rpe_profesor,
           k.numero_acta = numero_acta,
           k.fecha_acta = fecha_acta,
           k.num_oportunidad = num_oportunidad,
           k.modifico = modifico,
           k.fecha_modificacion = fecha_modificacion,
           k.caso_ea = caso_EA
     WHERE k.clave_unica = clave_unica AND k.clave_materia = clave_materia
       AND k.clave_ciclo_escolar = ciclo AND k.periodo = periodo
       AND k.clave_tipo_examen = tipo_examen
       AND k.cve_carrera = carrera AND k.cve_plan_estudios = plan;
  ELSE
    INSERT INTO Kardex (clave_unica, clave_materia, clave_ciclo_escolar, periodo, clave_tipo_examen,
                        estado_materia, clave_grupo, id_modalidad_sd, activo, cve_carrera,
                        cve_plan_estudios, generacion, calificacion, id_tipo_modalidad,
                        num_asistencias, rpe_profesor, numero_acta, fecha_acta, num_oportunidad,
                        modifico, fecha_modificacion, caso_ea)
    VALUES (clave_unica, clave_materia, ciclo, periodo, tipo_examen,
            edo_materia, clave_grupo, id_modalidad_sd, activo, carrera,
            plan, generacion, calif, tipo_modalidad,
            num_asistencias, rpe_profesor, numero_acta, fecha_acta, num_oportunidad,
            modifico, fecha_modificacion, caso_EA);
  END IF;
  SELECT 1 AS resultado;
END //

DELIMITER ;
