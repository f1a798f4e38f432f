#!/bin/sh
# Régénère le code typé (dsX.Designer.vb) de chaque dataset à partir de son schéma (dsX.xsd)
# avec le générateur xsd de Mono (paquet mono-devel), puis rend publiques les propriétés
# XColumn des tables et leur constructeur sans argument, que le générateur déclare Friend alors
# que les formulaires les lisent ou créent des tables à part (New dsX.TABLEDataTable).
# Les membres écrits à la main (DONNEE_PARAM(i)...) sont dans dsX.vb, hors génération.
set -e
cd "$(dirname "$0")"
tmp=$(mktemp -d)
for f in ds*.xsd; do
  n=${f%.xsd}
  xsd "$f" /dataset /language:VB /namespace:DirectPlanning /o:"$tmp" >/dev/null
  sed -e 's/Friend ReadOnly Property \([A-Za-z0-9_]*\)Column()/Public ReadOnly Property \1Column()/' \
      -e 's/^            Friend Sub New()$/            Public Sub New()/' \
      "$tmp/$n.vb" > "$n.Designer.vb"
done
rm -rf "$tmp"
